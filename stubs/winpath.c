/*
 * winpath.c - stand-in for the Windows file-name rules (LD_PRELOAD library).
 *
 * USB_Copy was written for Windows: it joins paths with '\' ("StartupPath & "\language.dat""), names the
 * USB sticks by drive letter ("E:\"), and writes "Masterdaten" where it reads "masterdaten". Windows
 * accepts all of that; Mono 6.8 on Linux hands such names to libc unchanged. This library sits in front
 * of the libc file calls that Mono (and libgdiplus, libmono-native) make and maps a name that does not
 * exist as given:
 *   - '\' becomes '/';
 *   - a path component "X:" (a drive letter) becomes "$USBCOPY_DRIVES/X", dropping whatever stands in
 *     front of it (Mono puts the current directory in front of "E:\dir", which it takes for relative);
 *     without USBCOPY_DRIVES drive names are left alone;
 *   - each component that does not exist is replaced by an existing one that differs only in (ASCII)
 *     case; from the first component that has no such match on, the rest is kept as given (so a new
 *     file or folder keeps its own name, in the mapped parent folder).
 * A name that exists as given is passed on unchanged.
 * Mono takes its drive list (Environment.GetLogicalDrives, DriveInfo) from /proc/self/mountinfo: opened
 * here, that file reads as its real lines plus one line per present stick (a folder "$USBCOPY_DRIVES/X"),
 * mounted at the drive root "X:\" (written X:\134, as mountinfo escapes '\'), file system vfat, from
 * its raw volume X.img.
 *
 * The Windows shell opens a document with the program its type belongs to, and Process.Start("x.pdf")
 * goes there; Mono 6.8 first tries to run the file itself and gives up when it may not. Here an existing
 * file whose name ends in ".pdf" (any case) may be run (access/faccessat with X_OK), and running it
 * (execve) runs the desktop's opener instead: xdg-open <that file>, looked up on PATH.
 *
 * Build: gcc -shared -fPIC -O2 -o stubs/bin/libwinpath.so stubs/winpath.c -ldl
 * Use:   LD_PRELOAD=stubs/bin/libwinpath.so USBCOPY_DRIVES=<drives folder> mono USB_Copy.exe
 */
#define _GNU_SOURCE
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
#include <sys/statfs.h>
#include <sys/mman.h>
#include <sys/statvfs.h>
#include <sys/sysmacros.h>
#include <sys/time.h>
#include <unistd.h>
#include <utime.h>

/* the pre-2.33 glibc stat entry points, still exported for old binaries */
int __xstat(int ver, const char *p, struct stat *st);
int __xstat64(int ver, const char *p, struct stat64 *st);
int __lxstat(int ver, const char *p, struct stat *st);
int __lxstat64(int ver, const char *p, struct stat64 *st);
int __fxstatat(int ver, int d, const char *p, struct stat *st, int fl);
int __fxstatat64(int ver, int d, const char *p, struct stat64 *st, int fl);
int __open_2(const char *p, int fl);
int __open64_2(const char *p, int fl);
int __openat_2(int d, const char *p, int fl);

/* the next (libc's) definition of a function; looked up once, the race is harmless */
static void *next_sym(const char *name, void **slot)
{
    void *f = __atomic_load_n(slot, __ATOMIC_RELAXED);
    if (!f) {
        f = dlsym(RTLD_NEXT, name);
        __atomic_store_n(slot, f, __ATOMIC_RELAXED);
    }
    return f;
}
#define NEXT(fn) ({ static void *slot_; (__typeof__(&fn))next_sym(#fn, &slot_); })

static int exists_at(int d, const char *p)
{
    struct stat st;
    return NEXT(fstatat)(d, p, &st, AT_SYMLINK_NOFOLLOW) == 0;
}

static int same_ascii_case(const char *a, const char *b)
{
    for (; *a && *b; a++, b++) {
        char x = *a, y = *b;
        if (x >= 'A' && x <= 'Z') x += 32;
        if (y >= 'A' && y <= 'Z') y += 32;
        if (x != y) return 0;
    }
    return *a == *b;
}

/* overwrite name (in place) with the entry of folder dir that equals it ignoring case; 0 if none */
static int find_case(int d, const char *dir, char *name)
{
    int fd = NEXT(openat)(d, dir, O_RDONLY | O_DIRECTORY | O_CLOEXEC);
    if (fd < 0) return 0;
    DIR *dp = fdopendir(fd);
    if (!dp) { close(fd); return 0; }
    struct dirent *e;
    int found = 0;
    while ((e = readdir(dp)) != NULL)
        if (same_ascii_case(e->d_name, name)) {
            memcpy(name, e->d_name, strlen(name)); /* ASCII folding keeps the length */
            found = 1;
            break;
        }
    closedir(dp);
    return found;
}

/* the name to use for path (relative to folder d): path itself or buf (PATH_MAX bytes) */
static const char *map_at(int d, const char *path, char *buf)
{
    size_t n;
    if (!path || (n = strlen(path)) >= PATH_MAX || exists_at(d, path)) return path;

    /* '\' -> '/' */
    for (size_t i = 0; i <= n; i++) buf[i] = path[i] == '\\' ? '/' : path[i];

    /* the last component "X:" -> <drives>/X */
    const char *drives = getenv("USBCOPY_DRIVES");
    if (drives && *drives) {
        char *drive = NULL;
        for (char *c = buf; *c; c++)
            if ((c == buf || c[-1] == '/') && ((*c | 32) >= 'a' && (*c | 32) <= 'z') && c[1] == ':'
                && (c[2] == '/' || c[2] == '\0'))
                drive = c;
        if (drive) {
            size_t dl = strlen(drives), rl = strlen(drive + 2);
            char letter = *drive & ~32;
            if (dl + 2 + rl >= PATH_MAX) return path;
            memmove(buf + dl + 2, drive + 2, rl + 1);
            memcpy(buf, drives, dl);
            buf[dl] = '/';
            buf[dl + 1] = letter;
        }
    }

    /* component by component: an existing name as is, else one that differs only in case */
    for (char *c = buf, *end; *c; c = end) {
        while (*c == '/') c++;
        if (!*c) break;
        if ((end = strchr(c, '/')) != NULL) *end = '\0';
        if (!exists_at(d, buf)) {
            /* look for it in the parent folder: ".", "/" or buf up to the '/' before c */
            char *slash = c > buf ? c - 1 : NULL;
            int found;
            if (!slash) found = find_case(d, ".", c);
            else if (slash == buf) found = find_case(d, "/", c);
            else { *slash = '\0'; found = find_case(d, buf, c); *slash = '/'; }
            if (!found) { if (end) *end = '/'; break; } /* the rest stays as given */
        }
        if (!end) break;
        *end = '/';
    }
    return buf;
}
static const char *map(const char *path, char *buf) { return map_at(AT_FDCWD, path, buf); }

/* /proc/self/mountinfo with a line for each present stick, as a file of its own (fd), -1 for any other name */
static int mountinfo(const char *p, int fl)
{
    const char *drives = getenv("USBCOPY_DRIVES");
    char root[PATH_MAX], src[4 * PATH_MAX], buf[PATH_MAX], *s = src;
    struct stat st;
    ssize_t n;
    int in, fd;
    if (!p || strcmp(p, "/proc/self/mountinfo") != 0 || !drives || !*drives || !NEXT(realpath)(drives, root)
        || (in = NEXT(open)(p, O_RDONLY | O_CLOEXEC)) < 0)
        return -1;
    if ((fd = memfd_create("mountinfo", (fl & O_CLOEXEC) ? MFD_CLOEXEC : 0)) < 0) { close(in); return -1; }
    while ((n = read(in, buf, sizeof buf)) > 0) write(fd, buf, n);
    close(in);
    for (const char *c = root; *c; c++) /* the source, escaped as mountinfo does */
        s += strchr(" \t\n\\", *c) ? sprintf(s, "\\%03o", *c) : sprintf(s, "%c", *c);
    for (char l = 'A'; l <= 'Z'; l++) {
        snprintf(buf, sizeof buf, "%s/%c", root, l);
        if (NEXT(fstatat)(AT_FDCWD, buf, &st, 0) == 0 && S_ISDIR(st.st_mode))
            dprintf(fd, "%d 1 %u:%u / %c:\\134 rw - vfat %s/%c.img rw\n", 9000 + l, major(st.st_dev),
                    minor(st.st_dev), l, src, l);
    }
    lseek(fd, 0, SEEK_SET);
    return fd;
}

/* wrappers: a path argument p (or p and q), mapped before the real call */
#define WRAP(ret, fn, params, args) \
    ret fn params { char b_[PATH_MAX]; p = map(p, b_); return NEXT(fn) args; }
#define WRAP_AT(ret, fn, params, args) \
    ret fn params { char b_[PATH_MAX]; p = map_at(d, p, b_); return NEXT(fn) args; }
#define WRAP2(ret, fn, params, args) \
    ret fn params { char b_[PATH_MAX], c_[PATH_MAX]; p = map(p, b_); q = map(q, c_); return NEXT(fn) args; }

#define OPEN_MODE(fl) \
    mode_t m = 0; \
    if ((fl) & (O_CREAT | O_TMPFILE)) { va_list ap; va_start(ap, fl); m = va_arg(ap, mode_t); va_end(ap); }

#define MOUNTINFO int mi_ = mountinfo(p, fl); if (mi_ >= 0) return mi_;
int open(const char *p, int fl, ...)
{ OPEN_MODE(fl) MOUNTINFO char b_[PATH_MAX]; return NEXT(open)(map(p, b_), fl, m); }
int open64(const char *p, int fl, ...)
{ OPEN_MODE(fl) MOUNTINFO char b_[PATH_MAX]; return NEXT(open64)(map(p, b_), fl, m); }
int openat(int d, const char *p, int fl, ...)
{ OPEN_MODE(fl) MOUNTINFO char b_[PATH_MAX]; return NEXT(openat)(d, map_at(d, p, b_), fl, m); }
int openat64(int d, const char *p, int fl, ...)
{ OPEN_MODE(fl) MOUNTINFO char b_[PATH_MAX]; return NEXT(openat64)(d, map_at(d, p, b_), fl, m); }
WRAP(int, __open_2, (const char *p, int fl), (p, fl))
WRAP(int, __open64_2, (const char *p, int fl), (p, fl))
WRAP_AT(int, __openat_2, (int d, const char *p, int fl), (d, p, fl))
WRAP(int, creat, (const char *p, mode_t m), (p, m))
WRAP(int, creat64, (const char *p, mode_t m), (p, m))
WRAP(FILE *, fopen, (const char *p, const char *mode), (p, mode))
WRAP(FILE *, fopen64, (const char *p, const char *mode), (p, mode))
WRAP(FILE *, freopen, (const char *p, const char *mode, FILE *f), (p, mode, f))
WRAP(FILE *, freopen64, (const char *p, const char *mode, FILE *f), (p, mode, f))

WRAP(int, stat, (const char *p, struct stat *st), (p, st))
WRAP(int, stat64, (const char *p, struct stat64 *st), (p, st))
WRAP(int, lstat, (const char *p, struct stat *st), (p, st))
WRAP(int, lstat64, (const char *p, struct stat64 *st), (p, st))
WRAP_AT(int, fstatat, (int d, const char *p, struct stat *st, int fl), (d, p, st, fl))
WRAP_AT(int, fstatat64, (int d, const char *p, struct stat64 *st, int fl), (d, p, st, fl))
WRAP(int, __xstat, (int v, const char *p, struct stat *st), (v, p, st))
WRAP(int, __xstat64, (int v, const char *p, struct stat64 *st), (v, p, st))
WRAP(int, __lxstat, (int v, const char *p, struct stat *st), (v, p, st))
WRAP(int, __lxstat64, (int v, const char *p, struct stat64 *st), (v, p, st))
WRAP_AT(int, __fxstatat, (int v, int d, const char *p, struct stat *st, int fl), (v, d, p, st, fl))
WRAP_AT(int, __fxstatat64, (int v, int d, const char *p, struct stat64 *st, int fl), (v, d, p, st, fl))
WRAP(int, statvfs, (const char *p, struct statvfs *st), (p, st))
WRAP(int, statvfs64, (const char *p, struct statvfs64 *st), (p, st))
WRAP(int, statfs, (const char *p, struct statfs *st), (p, st))
WRAP(int, statfs64, (const char *p, struct statfs64 *st), (p, st))
/* a document that the shell opens: an existing file named *.pdf */
static int document_at(int d, const char *p)
{
    size_t n = p ? strlen(p) : 0;
    struct stat st;
    return n > 4 && strcasecmp(p + n - 4, ".pdf") == 0 && NEXT(fstatat)(d, p, &st, 0) == 0 && S_ISREG(st.st_mode);
}
WRAP(int, access, (const char *p, int mode), (p, document_at(AT_FDCWD, p) ? mode & ~X_OK : mode))
WRAP_AT(int, faccessat, (int d, const char *p, int mode, int fl), (d, p, document_at(d, p) ? mode & ~X_OK : mode, fl))
int execve(const char *p, char *const argv[], char *const envp[])
{
    char b_[PATH_MAX];
    p = map(p, b_);
    char *const open_[] = { "xdg-open", (char *)p, NULL };
    return document_at(AT_FDCWD, p) ? execvpe(open_[0], open_, envp) : NEXT(execve)(p, argv, envp);
}
WRAP(ssize_t, readlink, (const char *p, char *out, size_t len), (p, out, len))
WRAP(char *, realpath, (const char *p, char *out), (p, out))

WRAP(DIR *, opendir, (const char *p), (p))
WRAP(int, chdir, (const char *p), (p))
/* Mono takes "E:\d\sub" for one name and makes none of the missing folders in it; Windows makes them all
   (below the drive's own folder, which stands for the stick and is never made here) */
int mkdir(const char *p, mode_t m)
{
    char b_[PATH_MAX];
    const char *q = map(p, b_), *dr = getenv("USBCOPY_DRIVES");
    int r = NEXT(mkdir)(q, m);
    if (r < 0 && errno == ENOENT && q == b_ && strchr(p, '\\')) {
        size_t dl = dr ? strlen(dr) : 0;
        char *s = b_ + 1;
        if (dl && strncmp(b_, dr, dl) == 0 && b_[dl] == '/' && b_[dl + 1] && b_[dl + 2] == '/') s = b_ + dl + 3;
        for (; (s = strchr(s, '/')) != NULL; s++) { *s = '\0'; NEXT(mkdir)(b_, m); *s = '/'; }
        r = NEXT(mkdir)(q, m);
    }
    return r;
}
WRAP_AT(int, mkdirat, (int d, const char *p, mode_t m), (d, p, m))
WRAP(int, rmdir, (const char *p), (p))
WRAP(int, unlink, (const char *p), (p))
WRAP_AT(int, unlinkat, (int d, const char *p, int fl), (d, p, fl))
WRAP(int, remove, (const char *p), (p))
WRAP2(int, rename, (const char *p, const char *q), (p, q))
WRAP2(int, link, (const char *p, const char *q), (p, q))
WRAP(int, truncate, (const char *p, off_t len), (p, len))
WRAP(int, truncate64, (const char *p, off64_t len), (p, len))
WRAP(int, chmod, (const char *p, mode_t m), (p, m))
WRAP(int, chown, (const char *p, uid_t u, gid_t g), (p, u, g))
WRAP(int, lchown, (const char *p, uid_t u, gid_t g), (p, u, g))
WRAP(int, utime, (const char *p, const struct utimbuf *t), (p, t))
WRAP(int, utimes, (const char *p, const struct timeval t[2]), (p, t))
WRAP(int, lutimes, (const char *p, const struct timeval t[2]), (p, t))
WRAP_AT(int, utimensat, (int d, const char *p, const struct timespec t[2], int fl), (d, p, t, fl))
