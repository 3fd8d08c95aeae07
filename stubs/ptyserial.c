/* Stand-in helper, not part of the program: lets Mono's SerialPort open the pseudo-terminal of a
   stand-in device (SerialDevice) as a serial port. Mono sets the modem lines when it opens a port,
   and those ioctls fail on a pseudo-terminal, so here they succeed instead.
   Build: gcc -shared -fPIC -o ptyserial.so ptyserial.c -ldl; load with LD_PRELOAD=ptyserial.so. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real_ioctl)(int, unsigned long, void *);
    va_list args;
    va_start(args, request);
    void *argument = va_arg(args, void *);
    va_end(args);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    int result = real_ioctl(fd, request, argument);
    if (result < 0 && (request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC)) {
        if (request == TIOCMGET)
            *(int *)argument = 0;
        return 0;
    }
    return result;
}
