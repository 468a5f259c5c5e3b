/* Stand-in for Windows' kernel32 on this machine (libkernel32.so, built and installed by stubs/setup).
 * - Sleep(ms), for the macros' `Declare Sub Sleep Lib "kernel32"` under Mono.
 * - Loaded with LD_PRELOAD, it gives the file calls Mono makes the Windows path handling that Mono 6
 *   no longer has (MONO_IOMAP is gone): in a path with a backslash each '\' is a '/', and a drive
 *   path "X:\..." names the folder "X:" in the run's working folder, WINDRIVES (set to the first
 *   process's working folder when unset), as does "X:/...\" (Mono turns all but the last '\' of a
 *   child's working folder); a drive path or a rooted one ("\dir\...") drops the folder
 *   that Mono put before it to make it full. Other paths are left alone. */
#define _GNU_SOURCE
#include <ctype.h>
#include <dirent.h>
#include <dlfcn.h>
#include <errno.h>
#include <fcntl.h>
#include <limits.h>
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <time.h>
#include <unistd.h>

void Sleep(unsigned int ms)
{
    struct timespec t = { ms / 1000, (long)(ms % 1000) * 1000000L };
    while (nanosleep(&t, &t) == -1 && errno == EINTR)
        ;
}

__attribute__((constructor)) static void drives_root(void)
{
    char cwd[PATH_MAX];
    if (!getenv("WINDRIVES") && getcwd(cwd, sizeof cwd))
        setenv("WINDRIVES", cwd, 0);
}

static const char *winpath(const char *p, char *buf)
{
    size_t i, n;
    const char *root = getenv("WINDRIVES");
    if (!p || !strchr(p, '\\') || strlen(p) >= PATH_MAX / 2)
        return p;
    for (i = 0; p[i]; i++)
        if ((i == 0 || p[i - 1] == '/') && (p[i] == '\\' || (isalpha((unsigned char)p[i]) && p[i + 1] == ':' && (p[i + 2] == '\\' || (i == 0 && p[i + 2] == '/')))))
            break;
    buf[0] = 0;
    if (!p[i])
        i = 0;
    else if (p[i] != '\\' && root)
        snprintf(buf, PATH_MAX / 2, "%s/", root);
    n = strlen(buf);
    for (; *(p + i) && n < PATH_MAX - 1; i++)
        buf[n++] = p[i] == '\\' ? '/' : p[i];
    buf[n] = 0;
    return buf;
}

#define REAL(name) static __typeof__(name) *real; if (!real) real = dlsym(RTLD_NEXT, #name); char b[PATH_MAX]
#define WRAP1(ret, name, T) ret name(const char *p, T a) { REAL(name); return real(winpath(p, b), a); }

int open(const char *p, int flags, ...)
{
    mode_t mode = 0;
    REAL(open);
    if (flags & (O_CREAT | O_TMPFILE)) {
        va_list ap;
        va_start(ap, flags);
        mode = va_arg(ap, int);
        va_end(ap);
    }
    return real(winpath(p, b), flags, mode);
}

WRAP1(FILE *, fopen, const char *)
WRAP1(int, stat, struct stat *)
WRAP1(int, lstat, struct stat *)
WRAP1(int, access, int)
WRAP1(int, chmod, mode_t)
WRAP1(int, mkdir, mode_t)
WRAP1(char *, realpath, char *)
WRAP1(int, utimes, const struct timeval *)

int chdir(const char *p) { REAL(chdir); return real(winpath(p, b)); }
int rmdir(const char *p) { REAL(rmdir); return real(winpath(p, b)); }
int unlink(const char *p) { REAL(unlink); return real(winpath(p, b)); }
int remove(const char *p) { REAL(remove); return real(winpath(p, b)); }
DIR *opendir(const char *p) { REAL(opendir); return real(winpath(p, b)); }

int rename(const char *from, const char *to)
{
    char b2[PATH_MAX];
    REAL(rename);
    return real(winpath(from, b), winpath(to, b2));
}

int link(const char *from, const char *to)
{
    char b2[PATH_MAX];
    REAL(link);
    return real(winpath(from, b), winpath(to, b2));
}

int execve(const char *p, char *const argv[], char *const envp[])
{
    REAL(execve);
    return real(winpath(p, b), argv, envp);
}
