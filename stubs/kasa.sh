#!/usr/bin/env bash
# Stand-in for the till program, which starts wyswietlacz.exe. Run it from the folder where the
# pole display stand-in made its COM link. It makes the folder "c:\" there (Mono has no C: drive
# for the designer's FileSystemWatcher path), computes the launch token as a till must (the
# seconds since local midnight XOR 5918), and starts the built program under Mono with the
# modem-line stand-in preloaded, in Polish with the Windows code page 1250 where that locale exists,
# and the system's messages in English (LC_MESSAGES=C; see the README's Install section).
# Usage: bash stubs/kasa.sh CONTROL_FILE DISPLAY_TYPE [SYSTRAY [DYMEK]]
set -e
tu=$(cd "$(dirname "$0")" && pwd)
gcc -shared -fPIC -o "$tu/liniemodemu.so" "$tu/liniemodemu.c" -ldl
mkdir -p 'c:\'
IFS=: read -r g m s <<< "$(date +%H:%M:%S)"
token=$(( (10#$g * 3600 + 10#$m * 60 + 10#$s) ^ 5918 ))
LANG=pl_PL.windows-1250 LC_MESSAGES=C LD_PRELOAD="$tu/liniemodemu.so" \
  exec mono "$tu/../src/bin/Debug/net48/wyswietlacz.exe" "$1" "$token" "${@:2}"
