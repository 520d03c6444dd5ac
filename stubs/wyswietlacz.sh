#!/bin/sh
# Stand-in for the customer pole display on serial port N (a device these machines lack).
# Makes a pseudo-terminal whose other end is the link COMN in the current folder, which Mono opens
# for PortName "COMN", and appends every byte the program sends to COMN.out there.
# It outlives the program opening and closing the port for every message.
# Usage: sh stubs/wyswietlacz.sh N &
N=${1:?usage: wyswietlacz.sh PORT_NUMBER}
exec socat -u "PTY,raw,echo=0,link=COM$N,ignoreeof" "OPEN:COM$N.out,creat,append"
