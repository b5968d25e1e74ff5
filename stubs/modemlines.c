/* Stand-in for a serial printer's modem lines, which Linux pseudo-terminals lack.
 * Preloaded into the program (LD_PRELOAD), it answers TIOCMGET, TIOCMSET, TIOCMBIS and TIOCMBIC
 * for pty slaves (character devices of major 136 to 143): it keeps the lines that were set and
 * reports DSR, CTS and CD as asserted while the printer can take more bytes, and none while it
 * cannot or once it has gone. Every other call goes on to the real ioctl.
 * Build: gcc -shared -fPIC -o stubs/modemlines.so stubs/modemlines.c -ldl */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <poll.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <sys/stat.h>
#include <sys/sysmacros.h>

static int lines;

int ioctl(int fd, unsigned long request, ...)
{
    va_list ap;
    va_start(ap, request);
    void *arg = va_arg(ap, void *);
    va_end(ap);
    struct stat st;
    if ((request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC)
        && fstat(fd, &st) == 0 && S_ISCHR(st.st_mode)
        && major(st.st_rdev) >= 136 && major(st.st_rdev) <= 143) {
        int *bits = arg;
        int in = TIOCM_DSR | TIOCM_CTS | TIOCM_CD;
        struct pollfd p = { fd, POLLOUT, 0 };
        int ready = poll(&p, 1, 0) > 0 && (p.revents & (POLLOUT | POLLHUP)) == POLLOUT;
        if (request == TIOCMGET) *bits = (lines & ~in) | (ready ? in : 0);
        else if (request == TIOCMSET) lines = *bits;
        else if (request == TIOCMBIS) lines |= *bits;
        else lines &= ~*bits;
        return 0;
    }
    static int (*real_ioctl)(int, unsigned long, void *);
    if (!real_ioctl) real_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    return real_ioctl(fd, request, arg);
}
