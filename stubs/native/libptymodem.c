/* Stand-in for the modem lines of a real serial port (the door lock's RS-232 line).
 * A pseudo-terminal has no DTR/RTS/CTS/DSR/CD, so Mono's SerialPort.Open fails on one with
 * "Inappropriate ioctl for device". Loaded with LD_PRELOAD into the program's Mono process, this
 * answers the modem-line ioctls for pty file descriptors from a per-descriptor register (the far
 * side always shows CTS, DSR and CD) and passes every other call to the real ioctl. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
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

int ioctl(int fd, unsigned long req, ...)
{
    static int (*real)(int, unsigned long, void *);
    va_list ap;
    va_start(ap, req);
    void *arg = va_arg(ap, void *);
    va_end(ap);
    if (!real) real = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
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
    return real(fd, req, arg);
}
