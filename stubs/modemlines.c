/* Stand-in for a serial adapter's modem-control lines, preloaded (LD_PRELOAD) by stubs/run.sh.
   Mono's SerialPort.Open sets RTS and DTR through TIOCMGET/TIOCMSET, which a pseudo-terminal
   refuses with ENOTTY, so the port could not open on the pseudo-terminal that stands for the
   device's serial line. Here those two requests, when so refused, succeed, TIOCMGET reading no
   lines set; every other call is the real ioctl's. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, void *);
    va_list args;
    va_start(args, request);
    void *arg = va_arg(args, void *);
    va_end(args);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    int result = real_ioctl(fd, request, arg);
    if (result == -1 && errno == ENOTTY && (request == TIOCMGET || request == TIOCMSET)) {
        if (request == TIOCMGET)
            *(int *)arg = 0;
        return 0;
    }
    return result;
}
