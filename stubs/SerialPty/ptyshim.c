/* Serial stand-in for the drivers that use System.IO.Ports: Mono opens a serial port and then sets
   its DTR/RTS lines, which a pseudo-terminal refuses (ENOTTY), so Open fails. Loaded with
   LD_PRELOAD, this lets those modem-line calls succeed on a pseudo-terminal; all other calls go on
   unchanged. The port itself is a pty that socat joins to a device stand-in on loopback, e.g.
   socat pty,link=COM5,raw,echo=0 tcp:127.0.0.1:<port>  (the drivers open "COM<n>" in the current folder).
   Build: gcc -shared -fPIC -o out/libptyshim.so stubs/SerialPty/ptyshim.c -ldl */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>

int ioctl(int fd, unsigned long req, ...)
{
    static int (*echt)(int, unsigned long, ...);
    va_list a;
    va_start(a, req);
    void *arg = va_arg(a, void *);
    va_end(a);
    if (!echt) echt = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
    int r = echt(fd, req, arg);
    if (r < 0 && errno == ENOTTY && (req == TIOCMBIS || req == TIOCMBIC || req == TIOCMGET || req == TIOCMSET)) {
        if (req == TIOCMGET) *(int *)arg = 0;
        return 0;
    }
    return r;
}
