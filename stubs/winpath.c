/*
 * Stand-in for the Windows file system's path rules, loaded with LD_PRELOAD by the start and
 * the tests. The program joins its paths with "\" and names drive C:; Mono hands such paths
 * to the C library as they are. Each call below turns every "\" into "/" before handing on,
 * so "C:\SytemexData\Update" is the folder C:/SytemexData/Update under the working folder,
 * which stands for drive C:. mkdir also makes missing parent folders, since
 * Directory.CreateDirectory cannot see "\" as a separator.
 */
#define _GNU_SOURCE
#include <dirent.h>
#include <dlfcn.h>
#include <errno.h>
#include <fcntl.h>
#include <limits.h>
#include <stdarg.h>
#include <stdio.h>
#include <string.h>
#include <sys/stat.h>
#include <sys/statfs.h>
#include <sys/time.h>
#include <sys/types.h>
#include <unistd.h>
#include <utime.h>

static __thread char buf1[PATH_MAX], buf2[PATH_MAX];

static const char *conv(const char *path, char *buf)
{
    size_t i;

    if (path == NULL || strchr(path, '\\') == NULL || strlen(path) >= PATH_MAX)
        return path;
    for (i = 0; path[i] != '\0'; i++)
        buf[i] = path[i] == '\\' ? '/' : path[i];
    buf[i] = '\0';
    return buf;
}

#define NEXT(name) static __typeof__(name) *next; if (!next) next = dlsym(RTLD_NEXT, #name)

#define WRAP1(ret, name, T1)                                              \
    ret name(const char *p, T1 a) { NEXT(name); return next(conv(p, buf1), a); }
#define WRAP0(ret, name)                                                  \
    ret name(const char *p) { NEXT(name); return next(conv(p, buf1)); }
#define WRAP2(ret, name)                                                  \
    ret name(const char *p, const char *q) { NEXT(name); return next(conv(p, buf1), conv(q, buf2)); }

WRAP1(int, stat, struct stat *)
WRAP1(int, lstat, struct stat *)
WRAP1(int, stat64, struct stat64 *)
WRAP1(int, lstat64, struct stat64 *)
WRAP1(int, access, int)
WRAP1(int, chmod, mode_t)
WRAP1(int, utime, const struct utimbuf *)
WRAP1(int, statfs, struct statfs *)
WRAP1(char *, realpath, char *)
WRAP1(FILE *, fopen, const char *)
WRAP1(FILE *, fopen64, const char *)
WRAP0(int, rmdir)
WRAP0(int, unlink)
WRAP0(int, chdir)
WRAP0(DIR *, opendir)
WRAP2(int, rename)
WRAP2(int, link)
WRAP2(int, symlink)

int utimes(const char *p, const struct timeval times[2])
{
    NEXT(utimes);
    return next(conv(p, buf1), times);
}

ssize_t readlink(const char *p, char *out, size_t size)
{
    NEXT(readlink);
    return next(conv(p, buf1), out, size);
}

#define WRAPOPEN(name)                                                    \
    int name(const char *p, int flags, ...)                               \
    {                                                                     \
        va_list ap;                                                       \
        mode_t mode;                                                      \
        NEXT(name);                                                       \
        va_start(ap, flags);                                              \
        mode = va_arg(ap, mode_t);                                        \
        va_end(ap);                                                       \
        return next(conv(p, buf1), flags, mode);                          \
    }

WRAPOPEN(open)
WRAPOPEN(open64)

int mkdir(const char *p, mode_t mode)
{
    char *s;
    const char *path = conv(p, buf1);

    NEXT(mkdir);
    if (path != buf1) {
        strncpy(buf1, path, PATH_MAX - 1);
        buf1[PATH_MAX - 1] = '\0';
    }
    for (s = strchr(buf1 + 1, '/'); s != NULL; s = strchr(s + 1, '/')) {
        *s = '\0';
        if (next(buf1, mode) != 0 && errno != EEXIST) {
            *s = '/';
            break;
        }
        *s = '/';
    }
    return next(buf1, mode);
}
