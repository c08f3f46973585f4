/* Stand-in for the modem lines of a serial port, for pseudo-terminals.
 * Mono's SerialPort.Open sets DTR and RTS with ioctl TIOCMGET/TIOCMBIS, which a pty answers
 * with ENOTTY because it has no modem lines, so Open fails. Preloaded into Mono (LD_PRELOAD),
 * this reports success (and no lines set) where the real ioctl answers ENOTTY to TIOCMGET,
 * TIOCMSET, TIOCMBIS or TIOCMBIC; every other call passes through. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, ...);
    va_list args;
    va_start(args, request);
    void *arg = va_arg(args, void *);
    va_end(args);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    int result = real_ioctl(fd, request, arg);
    if (result == -1 && errno == ENOTTY &&
        (request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC)) {
        if (request == TIOCMGET)
            *(int *)arg = 0;
        return 0;
    }
    return result;
}
