/* Stand-in for a serial port's line and speed controls on a pty, which has none: answers
 * TIOCMGET, TIOCMSET, TIOCGSERIAL and TIOCSSERIAL where the kernel answers ENOTTY, and leaves
 * every other call to the kernel, so that Mono's SerialPort opens a pty at any baud rate.
 * Loaded with LD_PRELOAD into the program's Mono process only: it takes itself out of the
 * environment, so that no process started from there loads it. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <stdlib.h>
#include <string.h>
#include <sys/ioctl.h>
#include <linux/serial.h>

__attribute__((constructor)) static void leave_environment(void)
{
    unsetenv("LD_PRELOAD");
}

int ioctl(int fd, unsigned long request, ...)
{
    static int (*kernel_ioctl)(int, unsigned long, void *);
    va_list args;
    va_start(args, request);
    void *arg = va_arg(args, void *);
    va_end(args);
    if (!kernel_ioctl)
        kernel_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    int result = kernel_ioctl(fd, request, arg);
    if (result == -1 && errno == ENOTTY) {
        switch (request) {
        case TIOCMGET:
            *(int *)arg = 0;
            return 0;
        case TIOCGSERIAL:
            memset(arg, 0, sizeof(struct serial_struct));
            return 0;
        case TIOCMSET:
        case TIOCSSERIAL:
            return 0;
        }
    }
    return result;
}
