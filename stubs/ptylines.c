/* Stand-in for a USB serial adapter's modem lines and custom rates, for a pty (LD_PRELOAD).
   Mono's SerialPort sets DTR/RTS with TIOCM* requests and rates without a B constant with
   TIOCGSERIAL/TIOCSSERIAL; a pty has neither and answers ENOTTY or EINVAL. Where the real ioctl
   fails so, these six requests are answered here: the line bits are remembered, and a zeroed
   serial_struct with a nonzero baud_base is handed out. Build: gcc -shared -fPIC -o x.so x.c -ldl */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <string.h>
#include <sys/ioctl.h>
#include <linux/serial.h>

static int lines[1024];

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real)(int, unsigned long, ...);
    va_list ap;
    void *arg;
    int r, *bits;
    va_start(ap, request);
    arg = va_arg(ap, void *);
    va_end(ap);
    if (!real) real = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    r = real(fd, request, arg);
    if (r == 0 || (errno != ENOTTY && errno != EINVAL) || fd < 0 || fd >= 1024) return r;
    bits = (int *)arg;
    switch (request) {
    case TIOCMGET: *bits = lines[fd]; return 0;
    case TIOCMSET: lines[fd] = *bits; return 0;
    case TIOCMBIS: lines[fd] |= *bits; return 0;
    case TIOCMBIC: lines[fd] &= ~*bits; return 0;
    case TIOCGSERIAL:
        memset(arg, 0, sizeof(struct serial_struct));
        ((struct serial_struct *)arg)->baud_base = 24000000;
        return 0;
    case TIOCSSERIAL: return 0;
    }
    return r;
}
