/* Stand-in help for the serial line, loaded with LD_PRELOAD into the program.
   - Mono's SerialPort sets and reads the modem lines, which a pseudo-terminal refuses with ENOTTY:
     those four requests succeed here (no lines set), so the gauge stand-in's pseudo-terminal opens
     as a COM port.
   - A pseudo-terminal has no line speed: writes to such a port take the time that they take on the
     gauge's line (38400 baud, ten bits a byte), as they do on a real serial port. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <unistd.h>

static char serial[4096];

int ioctl(int fd, unsigned long request, ...)
{
    static int (*real)(int, unsigned long, ...);
    va_list args;
    va_start(args, request);
    void *arg = va_arg(args, void *);
    va_end(args);
    if (!real)
        real = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    int result = real(fd, request, arg);
    if (result == -1 && errno == ENOTTY &&
        (request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC)) {
        if (request == TIOCMGET)
            *(int *)arg = 0;
        if (fd >= 0 && fd < (int)sizeof serial)
            serial[fd] = 1;
        return 0;
    }
    return result;
}

ssize_t write(int fd, const void *buffer, size_t count)
{
    static ssize_t (*real)(int, const void *, size_t);
    if (!real)
        real = (ssize_t (*)(int, const void *, size_t))dlsym(RTLD_NEXT, "write");
    ssize_t written = real(fd, buffer, count);
    if (written > 0 && fd >= 0 && fd < (int)sizeof serial && serial[fd])
        usleep(written * 10 * 1000000L / 38400);
    return written;
}

int close(int fd)
{
    static int (*real)(int);
    if (!real)
        real = (int (*)(int))dlsym(RTLD_NEXT, "close");
    if (fd >= 0 && fd < (int)sizeof serial)
        serial[fd] = 0;
    return real(fd);
}
