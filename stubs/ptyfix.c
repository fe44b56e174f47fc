/*
 * Part of the stand-in for the MRD2 reader (a device that is not here): preloaded into Mono
 * (LD_PRELOAD), it lets SerialPort.Open work on the stand-in's pseudo-terminal. Mono sets the
 * modem lines (DTR, RTS) on open, and a pseudo-terminal refuses those calls with ENOTTY. Where
 * the real call fails so, TIOCMGET (no lines set), TIOCMSET, TIOCMBIS and TIOCMBIC answer with
 * success; every other call passes through.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, ...);
    va_list args;
    void *arg;
    int result;

    va_start(args, request);
    arg = va_arg(args, void *);
    va_end(args);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    result = real_ioctl(fd, request, arg);
    if (result == -1 && errno == ENOTTY &&
        (request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC)) {
        if (request == TIOCMGET)
            *(int *)arg = 0;
        return 0;
    }
    return result;
}
