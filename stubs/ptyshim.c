/* Part of the serial-line stand-in (not the real thing): LD_PRELOAD library that lets Mono's
   SerialPort open a pty. Mono 6.8 sets DTR/RTS through TIOCMGET/TIOCMSET, which a pty refuses
   with ENOTTY ("Inappropriate ioctl for device"). Every ioctl is passed through; a modem-line
   request that fails with ENOTTY or EINVAL succeeds instead, TIOCMGET giving no lines set. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long req, ...)
{
    static int (*real)(int, unsigned long, ...);
    va_list ap;
    void *arg;
    int r;
    va_start(ap, req);
    arg = va_arg(ap, void *);
    va_end(ap);
    if (!real) real = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    r = real(fd, req, arg);
    if (r == -1 && (errno == ENOTTY || errno == EINVAL) &&
        (req == TIOCMGET || req == TIOCMSET || req == TIOCMBIS || req == TIOCMBIC)) {
        if (req == TIOCMGET && arg) *(int *)arg = 0;
        errno = 0;
        return 0;
    }
    return r;
}
