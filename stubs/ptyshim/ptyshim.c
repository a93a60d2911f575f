/*
 * Stand-in for the modem-control lines (RTS, DTR, CTS, DSR, CD) of a real serial port.
 * The ADAM-4050 module and the RFID reader are replaced here by pseudo-terminals, which have
 * no modem-control lines: the kernel refuses TIOCMGET/TIOCMSET/TIOCMBIS/TIOCMBIC on them
 * ("Inappropriate ioctl for device"), and Mono's SerialPort uses them when it opens a port.
 * Loaded with LD_PRELOAD, this library lets those four calls succeed on such a device:
 * TIOCMGET reports the lines set last (CTS, DSR and CD always on), the others record them.
 * Every other call goes to the C library unchanged.
 * Build: gcc -shared -fPIC -o ptyshim.so ptyshim.c -ldl
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <stddef.h>
#include <unistd.h>
#include <sys/ioctl.h>

static int lines = TIOCM_CTS | TIOCM_DSR | TIOCM_CD;

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, ...);
    va_list ap;
    void *arg;
    int rc;

    va_start(ap, request);
    arg = va_arg(ap, void *);
    va_end(ap);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");

    rc = real_ioctl(fd, request, arg);
    if (rc == -1 && (errno == ENOTTY || errno == EINVAL) && arg != NULL && isatty(fd)) {
        int *bits = (int *)arg;
        switch (request) {
        case TIOCMGET: *bits = lines; return 0;
        case TIOCMSET: lines = *bits | TIOCM_CTS | TIOCM_DSR | TIOCM_CD; return 0;
        case TIOCMBIS: lines |= *bits; return 0;
        case TIOCMBIC: lines &= ~*bits; lines |= TIOCM_CTS | TIOCM_DSR | TIOCM_CD; return 0;
        }
    }
    return rc;
}
