/*
 * Stand-in for what a real serial port has and the pole display stand-in's pseudo-terminal lacks:
 * the modem-control lines (DTR, RTS) and parity. Preloaded with LD_PRELOAD; it changes a call only
 * where the real one failed, and leaves everything else alone.
 * - Linux pseudo-terminals answer TIOCMGET, TIOCMSET, TIOCMBIS and TIOCMBIC with ENOTTY, and Mono's
 *   SerialPort.Open sets DTR and RTS on every open: for those four, ioctl keeps the line bits in
 *   memory and answers success.
 * - They also drop the parity bit, and glibc's tcsetattr then fails with EINVAL (Elzab Omega and
 *   Aclas CD 8 use even parity): tcsetattr sets the rest without parity.
 * Built by the scripts that use it: gcc -shared -fPIC -o stubs/liniemodemu.so stubs/liniemodemu.c -ldl
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <termios.h>

static int linie;

int ioctl(int fd, unsigned long request, ...)
{
    static int (*prawdziwy)(int, unsigned long, ...);
    va_list ap;
    int *arg;
    int wynik;

    va_start(ap, request);
    arg = va_arg(ap, int *);
    va_end(ap);
    if (!prawdziwy)
        prawdziwy = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    wynik = prawdziwy(fd, request, arg);
    if (wynik == -1 && errno == ENOTTY && arg) {
        switch (request) {
        case TIOCMGET: *arg = linie; return 0;
        case TIOCMSET: linie = *arg; return 0;
        case TIOCMBIS: linie |= *arg; return 0;
        case TIOCMBIC: linie &= ~*arg; return 0;
        }
    }
    return wynik;
}

int tcsetattr(int fd, int kiedy, const struct termios *t)
{
    static int (*prawdziwy)(int, int, const struct termios *);
    struct termios bez_parzystosci;
    int wynik;

    if (!prawdziwy)
        prawdziwy = (int (*)(int, int, const struct termios *))dlsym(RTLD_NEXT, "tcsetattr");
    wynik = prawdziwy(fd, kiedy, t);
    if (wynik == -1 && errno == EINVAL && (t->c_cflag & PARENB)) {
        bez_parzystosci = *t;
        bez_parzystosci.c_cflag &= ~(PARENB | PARODD);
        return prawdziwy(fd, kiedy, &bez_parzystosci);
    }
    return wynik;
}
