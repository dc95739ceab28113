/*
 * Stand-in for the RS-232 cable and the RMV3 reset circuit, for tests and tries without the
 * hardware. Loaded with LD_PRELOAD into the program, it
 *  - opens the bare port names "COM1".."COM9" as $RD2_PORT_DIR/COMn (pseudo-terminals that
 *    run-with-module.sh makes), wherever the program's current directory is;
 *  - keeps DTR and RTS itself where a pseudo-terminal refuses the modem line requests, and
 *    answers DSR from the reset circuit: each DTR pulse (its rising edge) switches the module
 *    between RUN and PROGRAM, DSR is high in PROGRAM. The module starts in RUN; the mode is the
 *    file $RD2_PORT_DIR/mode ("PROGRAM" or absent), which the module stand-in reads too.
 */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <errno.h>
#include <fcntl.h>
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/ioctl.h>
#include <sys/stat.h>
#include <unistd.h>

static int lines = 0; /* TIOCM_DTR and TIOCM_RTS as the program set them */

static const char *port_path(const char *path, char *buf, size_t size)
{
	const char *dir = getenv("RD2_PORT_DIR");
	if (dir && strncmp(path, "COM", 3) == 0 && path[3] >= '1' && path[3] <= '9' && path[4] == 0) {
		snprintf(buf, size, "%s/%s", dir, path);
		return buf;
	}
	return path;
}

static void mode_path(char *buf, size_t size)
{
	snprintf(buf, size, "%s/mode", getenv("RD2_PORT_DIR") ? getenv("RD2_PORT_DIR") : ".");
}

static int in_program(void)
{
	char path[4096];
	mode_path(path, sizeof path);
	return access(path, F_OK) == 0;
}

static void toggle_mode(void)
{
	char path[4096];
	mode_path(path, sizeof path);
	if (access(path, F_OK) == 0) {
		unlink(path);
	} else {
		FILE *f = fopen(path, "w");
		if (f) {
			fputs("PROGRAM\n", f);
			fclose(f);
		}
	}
}

static int open_with(const char *name, const char *path, int flags, va_list ap)
{
	int (*real)(const char *, int, ...) = (int (*)(const char *, int, ...))dlsym(RTLD_NEXT, name);
	char buf[4096];
	mode_t mode = (flags & (O_CREAT | O_TMPFILE)) ? va_arg(ap, mode_t) : 0;
	return real(port_path(path, buf, sizeof buf), flags, mode);
}

int open(const char *path, int flags, ...)
{
	va_list ap;
	va_start(ap, flags);
	int fd = open_with("open", path, flags, ap);
	va_end(ap);
	return fd;
}

int open64(const char *path, int flags, ...)
{
	va_list ap;
	va_start(ap, flags);
	int fd = open_with("open64", path, flags, ap);
	va_end(ap);
	return fd;
}

int ioctl(int fd, unsigned long request, ...)
{
	int (*real)(int, unsigned long, ...) = (int (*)(int, unsigned long, ...))dlsym(RTLD_NEXT, "ioctl");
	va_list ap;
	va_start(ap, request);
	void *arg = va_arg(ap, void *);
	va_end(ap);
	int r = real(fd, request, arg);
	if (r != -1 || (errno != ENOTTY && errno != EINVAL) || !isatty(fd))
		return r;
	int *bits = arg, was = lines;
	switch (request) {
	case TIOCMGET:
		*bits = lines | (in_program() ? TIOCM_DSR : 0);
		return 0;
	case TIOCMSET:
		lines = *bits & (TIOCM_DTR | TIOCM_RTS);
		break;
	case TIOCMBIS:
		lines |= *bits & (TIOCM_DTR | TIOCM_RTS);
		break;
	case TIOCMBIC:
		lines &= ~*bits;
		break;
	default:
		return r;
	}
	if (!(was & TIOCM_DTR) && (lines & TIOCM_DTR))
		toggle_mode();
	return 0;
}
