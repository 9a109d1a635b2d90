/* Stand-in for the modem lines of a real serial port (the door lock's RS-232 line).
 * A pseudo-terminal has no DTR/RTS/CTS/DSR/CD, so Mono's SerialPort.Open fails on one with
 * "Inappropriate ioctl for device". Loaded with LD_PRELOAD into the program's Mono process, this
 * answers the modem-line ioctls for pty file descriptors from a per-descriptor register (the far
 * side always shows CTS, DSR and CD) and passes every other call to the real ioctl.
 * A Windows serial port also returns at once from a read of zero bytes, where Mono's first waits
 * for data; the program reads BytesToRead bytes, often none, so an endless wait on a pty with
 * nothing to read reports it readable and the zero-byte read returns at once. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <poll.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <sys/stat.h>
#include <sys/sysmacros.h>

static int lines[1024];

static int is_pty(int fd)
{
    struct stat st;
    if (fd < 0 || fd >= 1024 || fstat(fd, &st) != 0 || !S_ISCHR(st.st_mode)) return 0;
    return major(st.st_rdev) >= 136 && major(st.st_rdev) <= 143; /* Unix98 pty slaves */
}

static int (*real_ioctl)(int, unsigned long, void *);

int ioctl(int fd, unsigned long req, ...)
{
    va_list ap;
    va_start(ap, req);
    void *arg = va_arg(ap, void *);
    va_end(ap);
    if (!real_ioctl) real_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    if ((req == TIOCMGET || req == TIOCMSET || req == TIOCMBIS || req == TIOCMBIC) && is_pty(fd)) {
        int *v = arg;
        switch (req) {
        case TIOCMGET: *v = lines[fd] | TIOCM_CTS | TIOCM_DSR | TIOCM_CAR; break;
        case TIOCMSET: lines[fd] = *v & (TIOCM_DTR | TIOCM_RTS); break;
        case TIOCMBIS: lines[fd] |= *v & (TIOCM_DTR | TIOCM_RTS); break;
        default:       lines[fd] &= ~*v; break;
        }
        return 0;
    }
    return real_ioctl(fd, req, arg);
}

int poll(struct pollfd *fds, nfds_t n, int timeout)
{
    static int (*real_poll)(struct pollfd *, nfds_t, int);
    int avail = 0;
    if (!real_poll) real_poll = (int (*)(struct pollfd *, nfds_t, int))dlsym(RTLD_NEXT, "poll");
    if (!real_ioctl) real_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
    if (n == 1 && timeout < 0 && (fds[0].events & POLLIN) && is_pty(fds[0].fd)
        && real_ioctl(fds[0].fd, FIONREAD, &avail) == 0 && avail == 0) {
        fds[0].revents = POLLIN;
        return 1;
    }
    return real_poll(fds, n, timeout);
}
