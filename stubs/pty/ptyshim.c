/* Stand-in for the modem lines of a serial port (loaded with LD_PRELOAD under Mono).
   Mono's SerialPort sets DTR/RTS with TIOCMGET/TIOCMSET/TIOCMBIS/TIOCMBIC, which a
   pseudo-terminal refuses; on a terminal these four succeed here (TIOCMGET reports no
   lines), so SerialPort works on a socat pty pair. Every other ioctl goes to libc.
   A pty also has no parity bit: libc's tcsetattr reports EINVAL when the terminal
   drops PARENB, which it does here, so on a terminal that answer counts as done. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <stdarg.h>
#include <sys/ioctl.h>
#include <termios.h>
#include <unistd.h>

int ioctl(int fd, unsigned long req, ...)
{
	static int (*real_ioctl)(int, unsigned long, void *);
	va_list ap;
	void *arg;
	int r;

	va_start(ap, req);
	arg = va_arg(ap, void *);
	va_end(ap);
	if (!real_ioctl)
		real_ioctl = (int (*)(int, unsigned long, void *))dlsym(RTLD_NEXT, "ioctl");
	r = real_ioctl(fd, req, arg);
	if (r < 0 && (req == TIOCMGET || req == TIOCMSET || req == TIOCMBIS || req == TIOCMBIC) && isatty(fd)) {
		if (req == TIOCMGET && arg)
			*(int *)arg = 0;
		return 0;
	}
	return r;
}

int tcsetattr(int fd, int act, const struct termios *t)
{
	static int (*real_tcsetattr)(int, int, const struct termios *);
	int r;

	if (!real_tcsetattr)
		real_tcsetattr = (int (*)(int, int, const struct termios *))dlsym(RTLD_NEXT, "tcsetattr");
	r = real_tcsetattr(fd, act, t);
	if (r < 0 && errno == EINVAL && isatty(fd))
		return 0;
	return r;
}
