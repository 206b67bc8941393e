/* Part of the actuator stand-in, not of the program: preloaded into the program (LD_PRELOAD) so that
   Mono's SerialPort can open the pseudo-terminal that stands for the port. Right after opening, Mono
   sets and reads the modem lines (DTR, RTS) with the TIOCMBIS, TIOCMBIC and TIOCMGET ioctls, which a
   pseudo-terminal refuses; exactly those three are answered with success when the real call fails. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, void *);
    va_list ap;
    va_start(ap, request);
    void *arg = va_arg(ap, void *);
    va_end(ap);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    int result = real_ioctl(fd, request, arg);
    if (result == -1 && (request == TIOCMBIS || request == TIOCMBIC || request == TIOCMGET)) {
        if (request == TIOCMGET)
            *(int *)arg = 0;
        return 0;
    }
    return result;
}
