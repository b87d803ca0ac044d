/* Stand-in for a serial line's modem-control hardware on a pty, loaded with LD_PRELOAD into the
 * program that opens the pty (Mono's SerialPort here). A pty refuses the modem-line ioctls
 * (TIOCMGET, TIOCMSET, TIOCMBIS, TIOCMBIC): they are answered from a line state kept here, with
 * the far end's CTS, DSR and CD up. A break (tcsendbreak), which a pty drops, is put on the line
 * as the one 0 byte that a half-duplex SDI-12 line echoes. And as on Windows, reading what is
 * there (SerialPort.ReadExisting) returns at once when nothing is: Mono first waits in poll()
 * without a timeout, so an endless poll on an empty serial line (pty or tty) reports it readable,
 * and the read of nothing returns 0. Other devices and calls, and programs other than Mono, are
 * untouched, so it can be preloaded for a whole test run.
 *   gcc -shared -fPIC -o ptyline.so ptyline.c -ldl */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <poll.h>
#include <stdarg.h>
#include <string.h>
#include <sys/ioctl.h>
#include <sys/stat.h>
#include <sys/sysmacros.h>
#include <unistd.h>

static int line = TIOCM_CTS | TIOCM_DSR | TIOCM_CD;
static int (*real_ioctl)(int, unsigned long, void *);

/* Only a Mono process is served. */
static int in_mono(void)
{
    static int mono = -1;
    char exe[256];
    ssize_t n;
    if (mono < 0) {
        n = readlink("/proc/self/exe", exe, sizeof exe - 1);
        exe[n > 0 ? n : 0] = 0;
        mono = strstr(exe, "mono") != NULL;
    }
    return mono;
}

/* Unix98 pty slaves have majors 136 to 143. */
static int is_pty(int fd)
{
    struct stat st;
    return in_mono() && fstat(fd, &st) == 0 && S_ISCHR(st.st_mode) && major(st.st_rdev) >= 136 && major(st.st_rdev) <= 143;
}

int ioctl(int fd, unsigned long request, ...)
{
    va_list ap;
    void *arg;
    int *bits;
    va_start(ap, request);
    arg = va_arg(ap, void *);
    va_end(ap);
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    if ((request == TIOCMGET || request == TIOCMSET || request == TIOCMBIS || request == TIOCMBIC) && is_pty(fd)) {
        bits = arg;
        switch (request) {
        case TIOCMGET: *bits = line; break;
        case TIOCMSET: line = (*bits & (TIOCM_DTR | TIOCM_RTS)) | TIOCM_CTS | TIOCM_DSR | TIOCM_CD; break;
        case TIOCMBIS: line |= *bits; break;
        case TIOCMBIC: line &= ~*bits; break;
        }
        return 0;
    }
    return real_ioctl(fd, request, arg);
}

int tcsendbreak(int fd, int duration)
{
    static int (*real_tcsendbreak)(int, int);
    if (!real_tcsendbreak)
        real_tcsendbreak = (int (*)(int, int))dlsym(RTLD_NEXT, "tcsendbreak");
    if (is_pty(fd))
        return write(fd, "", 1) == 1 ? 0 : -1;
    return real_tcsendbreak(fd, duration);
}

int poll(struct pollfd *fds, nfds_t nfds, int timeout)
{
    static int (*real_poll)(struct pollfd *, nfds_t, int);
    int waiting = 0;
    if (!real_poll)
        real_poll = (int (*)(struct pollfd *, nfds_t, int))dlsym(RTLD_NEXT, "poll");
    if (!real_ioctl)
        real_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    if (nfds == 1 && timeout < 0 && (fds[0].events & POLLIN) && in_mono() && isatty(fds[0].fd)
        && real_ioctl(fds[0].fd, FIONREAD, &waiting) == 0 && waiting == 0) {
        fds[0].revents = POLLIN;
        return 1;
    }
    return real_poll(fds, nfds, timeout);
}
