/* Stand-in for the modem lines of an RS-422 adaptor, for a pty (LD_PRELOAD shim).
 * Mono's SerialPort reads and sets the modem-control lines, and those ioctls fail on a pty, so
 * it cannot open one. This wraps ioctl(): TIOCMGET/TIOCMSET/TIOCMBIS/TIOCMBIC succeed on a pty
 * (or wherever the real call fails with ENOTTY/EINVAL), and TIOCMGET reports CTS, DSR and CD set.
 * Build: gcc -shared -fPIC -o stubs/ptyshim.so stubs/ptyshim.c -ldl
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <sys/stat.h>
#include <sys/sysmacros.h>

typedef int (*ioctl_fn)(int, unsigned long, ...);

static ioctl_fn real_ioctl(void)
{
    static ioctl_fn real;
    if (!real)
        real = (ioctl_fn)dlsym(RTLD_NEXT, "ioctl");
    return real;
}

static int is_pty(int fd)
{
    struct stat st;
    unsigned int n;
    if (fstat(fd, &st) != 0 || !S_ISCHR(st.st_mode))
        return 0;
    /* Unix98 pty slaves have majors 136-143; a master answers TIOCGPTN. */
    if (major(st.st_rdev) >= 136 && major(st.st_rdev) <= 143)
        return 1;
    return real_ioctl()(fd, TIOCGPTN, &n) == 0;
}

static int modem(unsigned long request, void *arg)
{
    if (request == TIOCMGET && arg)
        *(int *)arg = TIOCM_CTS | TIOCM_DSR | TIOCM_CD | TIOCM_RTS | TIOCM_DTR;
    return 0;
}

int ioctl(int fd, unsigned long request, ...)
{
    ioctl_fn real = real_ioctl();
    va_list ap;
    void *arg;
    int ret, saved;

    va_start(ap, request);
    arg = va_arg(ap, void *);
    va_end(ap);

    if (request != TIOCMGET && request != TIOCMSET && request != TIOCMBIS && request != TIOCMBIC)
        return real(fd, request, arg);
    if (is_pty(fd))
        return modem(request, arg);
    ret = real(fd, request, arg);
    saved = errno;
    if (ret == -1 && (saved == ENOTTY || saved == EINVAL))
        return modem(request, arg);
    errno = saved;
    return ret;
}
