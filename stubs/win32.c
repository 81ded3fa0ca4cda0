/*
 * win32.c - stand-in for the Windows DLL functions USB_Copy calls (kernel32, user32) and for the maker's
 * USB helper oem_usb_support.dll, in one library (libwin32stub.so) so that they share the sticks and the
 * open handles. src/App.config (USB_Copy.exe.config) maps the DLL names to it with <dllmap>.
 *
 * The sticks: the folder $USBCOPY_DRIVES holds one folder per stick, named by its drive letter
 * (<drives>/E = the files of stick E:\; a stick is present when its folder exists), its raw volume
 * <drives>/E.img and its volume label <drives>/E.label (the label as text; no file = no label).
 *   - A stick's port is fixed by its letter: E = port 1, F = port 2, ... (K = 7, N = 10).
 *   - Its physical drive number is its drive index: E (index 4) = \\.\PhysicalDrive4.
 *   - Its serial number is USBCOPYSTICK<letter>.
 *   - Its raw volume has 512-byte sectors.
 * Paths from the program use '\' and drive letters and are mapped like stubs/winpath.c does:
 * '\' -> '/', the last component "X:" -> <drives>/X, and a missing name -> one differing only in case.
 *
 * Build: gcc -shared -fPIC -O2 -o stubs/bin/libwin32stub.so stubs/win32.c -lpthread
 */
#define _GNU_SOURCE
#include <dirent.h>
#include <errno.h>
#include <fcntl.h>
#include <ftw.h>
#include <limits.h>
#include <pthread.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <sys/stat.h>
#include <sys/statvfs.h>
#include <unistd.h>

#define ERROR_INVALID_FUNCTION 1
#define ERROR_FILE_NOT_FOUND 2
#define ERROR_PATH_NOT_FOUND 3
#define ERROR_TOO_MANY_OPEN_FILES 4
#define ERROR_ACCESS_DENIED 5
#define ERROR_INVALID_HANDLE 6
#define ERROR_SECTOR_NOT_FOUND 27
#define ERROR_GEN_FAILURE 31
#define ERROR_FILE_EXISTS 80
#define ERROR_DISK_FULL 112
#define ERROR_INSUFFICIENT_BUFFER 122
#define ERROR_NEGATIVE_SEEK 131
#define ERROR_REQUEST_ABORTED 1235

#define SECTOR 512

static __thread int last_error;

static long fail(int err) { last_error = err; return 0; }

static int win_error(int e)
{
    switch (e) {
    case ENOENT: return ERROR_FILE_NOT_FOUND;
    case ENOTDIR: return ERROR_PATH_NOT_FOUND;
    case EACCES: case EPERM: case EROFS: case EISDIR: return ERROR_ACCESS_DENIED;
    case EEXIST: return ERROR_FILE_EXISTS;
    case ENOSPC: return ERROR_DISK_FULL;
    case EMFILE: case ENFILE: return ERROR_TOO_MANY_OPEN_FILES;
    default: return ERROR_GEN_FAILURE;
    }
}

/* ---------------------------------------------------------------- sticks and paths */

static const char *drives(void)
{
    const char *d = getenv("USBCOPY_DRIVES");
    return d && *d ? d : NULL;
}

/* <drives>/<letter><suffix> into buf; 0 without a drives folder */
static int stick_file(char letter, const char *suffix, char *buf)
{
    const char *d = drives();
    return d && snprintf(buf, PATH_MAX, "%s/%c%s", d, letter, suffix) < PATH_MAX;
}

static int stick_present(char letter)
{
    char p[PATH_MAX];
    struct stat st;
    return letter >= 'A' && letter <= 'Z' && stick_file(letter, "", p) && stat(p, &st) == 0 && S_ISDIR(st.st_mode);
}

/* overwrite name with the entry of folder dir that equals it ignoring ASCII case; 0 if none */
static int find_case(const char *dir, char *name)
{
    DIR *dp = opendir(dir);
    struct dirent *e;
    int found = 0;
    if (!dp) return 0;
    while (!found && (e = readdir(dp)) != NULL)
        if (strcasecmp(e->d_name, name) == 0) {
            memcpy(name, e->d_name, strlen(name));
            found = 1;
        }
    closedir(dp);
    return found;
}

/* the Linux name for a path from the program, in out (PATH_MAX bytes) */
static const char *map_path(const char *path, char *out)
{
    char tmp[PATH_MAX];
    struct stat st;
    size_t n = strlen(path);
    if (n >= PATH_MAX) return path;
    for (size_t i = 0; i <= n; i++) tmp[i] = path[i] == '\\' ? '/' : path[i];

    char *drive = NULL;
    for (char *c = tmp; *c; c++)
        if ((c == tmp || c[-1] == '/') && ((*c | 32) >= 'a' && (*c | 32) <= 'z') && c[1] == ':' &&
            (c[2] == '/' || c[2] == '\0'))
            drive = c;
    if (drive && drives()) {
        char rest[PATH_MAX];
        strcpy(rest, drive + 2);
        if (snprintf(tmp, sizeof tmp, "%s/%c%s", drives(), *drive & ~32, rest) >= (int)sizeof tmp) return path;
    }
    strcpy(out, tmp);
    if (stat(out, &st) == 0) return out;

    /* component by component: as given if it exists, else a name differing only in case */
    for (char *c = out; *c;) {
        while (*c == '/') c++;
        if (!*c) break;
        char *end = strchr(c, '/');
        if (end) *end = '\0';
        if (stat(out, &st) != 0) {
            int found;
            if (c == out) found = find_case(".", c);
            else if (c == out + 1) found = find_case("/", c);
            else { c[-1] = '\0'; found = find_case(out, c); c[-1] = '/'; }
            if (!found) { if (end) *end = '/'; break; }
        }
        if (!end) break;
        *end = '/';
        c = end;
    }
    return out;
}

/* the letter of the stick whose root folder path names, 0 if it names none */
static char stick_root(const char *path)
{
    char m[PATH_MAX], real[PATH_MAX], root[PATH_MAX];
    if (!path || !drives() || !realpath(map_path(path, m), real) || !realpath(drives(), root)) return 0;
    size_t n = strlen(root);
    if (strncmp(real, root, n) != 0 || real[n] != '/' || real[n + 1] < 'A' || real[n + 1] > 'Z' || real[n + 2])
        return 0;
    return stick_present(real[n + 1]) ? real[n + 1] : 0;
}

/* ---------------------------------------------------------------- handles */

#define MAXH 256
static struct handle {
    int fd;          /* -1: slot free */
    char letter;     /* the stick whose raw volume this is, 0 for a plain file */
    char wrote, read; /* a write/read went through this handle already */
} handles[MAXH];
static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static int64_t written[26], verified[26]; /* bytes written to / read from each stick's volume */

__attribute__((constructor)) static void init(void)
{
    for (int i = 0; i < MAXH; i++) handles[i].fd = -1;
}

/* handle values are slot + 1; the slot of h, or NULL (and ERROR_INVALID_HANDLE) */
static struct handle *slot(int h)
{
    if (h >= 1 && h <= MAXH && handles[h - 1].fd >= 0) return &handles[h - 1];
    last_error = ERROR_INVALID_HANDLE;
    return NULL;
}

/* "\\.\E:" and "\\.\PhysicalDriveN" name the raw volume of a stick: its letter, else 0 */
static char device_letter(const char *name)
{
    if (!(name[0] == '\\' || name[0] == '/') || !(name[1] == '\\' || name[1] == '/') || name[2] != '.' ||
        !(name[3] == '\\' || name[3] == '/'))
        return 0;
    const char *d = name + 4;
    if (((*d | 32) >= 'a' && (*d | 32) <= 'z') && d[1] == ':' && (d[2] == '\0' || d[2] == '\\')) return *d & ~32;
    if (strncasecmp(d, "PhysicalDrive", 13) == 0 && d[13]) {
        char *end;
        long n = strtol(d + 13, &end, 10);
        if (!*end && n >= 0 && n < 26) return 'A' + n;
    }
    return 0;
}

long CreateFileA(const char *name, uint32_t access, uint32_t share, void *sa, uint32_t disposition,
                 uint32_t flags, void *templ)
{
    char p[PATH_MAX];
    const char *path;
    int fl, fd;
    char letter;
    (void)share; (void)sa; (void)flags; (void)templ;
    if (!name) { last_error = ERROR_PATH_NOT_FOUND; return -1; }

    if ((access & 0x80000000u) && (access & 0x40000000u)) fl = O_RDWR;
    else if (access & 0x40000000u) fl = O_WRONLY;
    else fl = O_RDONLY;

    letter = device_letter(name);
    if (letter) {
        if (!stick_present(letter) || !stick_file(letter, ".img", p)) { last_error = ERROR_FILE_NOT_FOUND; return -1; }
        path = p;
    } else {
        path = map_path(name, p);
        switch (disposition) {
        case 1: fl |= O_CREAT | O_EXCL; break;  /* CREATE_NEW */
        case 2: fl |= O_CREAT | O_TRUNC; break; /* CREATE_ALWAYS */
        case 4: fl |= O_CREAT; break;           /* OPEN_ALWAYS */
        case 5: fl |= O_TRUNC; break;           /* TRUNCATE_EXISTING */
        }
    }
    fd = open(path, fl | O_CLOEXEC, 0666);
    if (fd < 0) { last_error = win_error(errno); return -1; }

    pthread_mutex_lock(&lock);
    for (int i = 0; i < MAXH; i++)
        if (handles[i].fd < 0) {
            handles[i] = (struct handle){fd, letter, 0, 0};
            pthread_mutex_unlock(&lock);
            return i + 1;
        }
    pthread_mutex_unlock(&lock);
    close(fd);
    last_error = ERROR_TOO_MANY_OPEN_FILES;
    return -1;
}

long CloseHandle(int h)
{
    pthread_mutex_lock(&lock);
    struct handle *s = slot(h);
    if (s) { close(s->fd); s->fd = -1; }
    pthread_mutex_unlock(&lock);
    return s != NULL;
}

long ReadFile(int h, uint8_t *buf, uint32_t count, int32_t *done, void *overlapped)
{
    struct handle *s = slot(h);
    uint32_t got = 0;
    (void)overlapped;
    if (done) *done = 0;
    if (!s) return 0;
    while (got < count) {
        ssize_t n = read(s->fd, buf + got, count - got);
        if (n < 0 && errno == EINTR) continue;
        if (n < 0) return fail(win_error(errno));
        if (n == 0) break;
        got += n;
    }
    if (done) *done = got;
    if (s->letter) {
        pthread_mutex_lock(&lock);
        if (!s->read) { s->read = 1; verified[s->letter - 'A'] = 0; }
        verified[s->letter - 'A'] += got;
        pthread_mutex_unlock(&lock);
    }
    return 1;
}

long WriteFile(int h, const uint8_t *buf, uint32_t count, int32_t *done, void *overlapped)
{
    struct handle *s = slot(h);
    uint32_t put = 0, want = count;
    struct stat st;
    (void)overlapped;
    if (done) *done = 0;
    if (!s) return 0;
    if (s->letter && fstat(s->fd, &st) == 0) { /* a volume does not grow: stop at its end */
        off_t pos = lseek(s->fd, 0, SEEK_CUR);
        if (pos >= st.st_size) want = 0;
        else if ((off_t)want > st.st_size - pos) want = st.st_size - pos;
    }
    while (put < want) {
        ssize_t n = write(s->fd, buf + put, want - put);
        if (n < 0 && errno == EINTR) continue;
        if (n < 0) break;
        put += n;
    }
    if (done) *done = put;
    if (s->letter) {
        pthread_mutex_lock(&lock);
        if (!s->wrote) { s->wrote = 1; written[s->letter - 'A'] = 0; }
        written[s->letter - 'A'] += put;
        pthread_mutex_unlock(&lock);
    }
    if (put < count) return fail(put < want ? win_error(errno) : ERROR_SECTOR_NOT_FOUND);
    return 1;
}

/* moves by the whole 64-bit distance; the new position in *moved when given */
long SetFilePointerEx(int h, int64_t distance, int64_t *moved, uint32_t method)
{
    struct handle *s = slot(h);
    off_t pos;
    if (!s) return 0;
    if (method > 2 || (pos = lseek(s->fd, distance, method == 0 ? SEEK_SET : method == 1 ? SEEK_CUR : SEEK_END)) < 0)
        return fail(method > 2 ? ERROR_INVALID_FUNCTION : ERROR_NEGATIVE_SEEK);
    if (moved) *moved = pos;
    return 1;
}

long FlushFileBuffers(int h)
{
    struct handle *s = slot(h);
    if (!s) return 0;
    if (fsync(s->fd) != 0) return fail(win_error(errno));
    return 1;
}

struct disk_geometry {
    int64_t cylinders;
    int32_t media_type, tracks_per_cylinder, sectors_per_track, bytes_per_sector;
};

long DeviceIoControl(int h, uint32_t code, void *in, uint32_t in_size, void *out, uint32_t out_size,
                     int32_t *returned, void *overlapped)
{
    struct handle *s = slot(h);
    (void)in; (void)in_size; (void)overlapped;
    if (returned) *returned = 0;
    if (!s) return 0;
    switch (code) {
    case 0x70000: { /* IOCTL_DISK_GET_DRIVE_GEOMETRY */
        struct stat st;
        struct disk_geometry g = {0, 11 /* RemovableMedia */, 1, 1, SECTOR};
        if (!s->letter) return fail(ERROR_INVALID_FUNCTION);
        if (out_size < sizeof g) return fail(ERROR_INSUFFICIENT_BUFFER);
        if (fstat(s->fd, &st) != 0) return fail(win_error(errno));
        /* whole cylinders: the largest tracks (<= 255) x sectors (<= 63) that divides the sector count */
        int64_t sectors = st.st_size / SECTOR;
        if (sectors == 0) return fail(ERROR_SECTOR_NOT_FOUND);
        for (int t = 1; t <= 255; t++)
            for (int k = 1; k <= 63; k++)
                if (t * k > g.tracks_per_cylinder * g.sectors_per_track && sectors % (t * k) == 0) {
                    g.tracks_per_cylinder = t;
                    g.sectors_per_track = k;
                }
        g.cylinders = sectors / (g.tracks_per_cylinder * g.sectors_per_track);
        memcpy(out, &g, sizeof g);
        if (returned) *returned = sizeof g;
        return 1;
    }
    case 0x90018: /* FSCTL_LOCK_VOLUME */
    case 0x90020: /* FSCTL_DISMOUNT_VOLUME */
    case 0x9001C: /* FSCTL_UNLOCK_VOLUME */
        return 1;
    }
    return fail(ERROR_INVALID_FUNCTION);
}

/* ---------------------------------------------------------------- files and drives */

typedef int32_t (*progress_routine)(int64_t total, int64_t transferred, int64_t stream_size,
                                    int64_t stream_transferred, int32_t stream, int32_t reason,
                                    int32_t source, int32_t destination, int32_t data);

long CopyFileExA(const char *from, const char *to, progress_routine progress, int32_t data, int32_t *cancel,
                 int64_t flags)
{
    char a[PATH_MAX], b[PATH_MAX];
    static const size_t chunk = 1 << 20;
    struct stat st;
    int in, out, r = 0, quiet = 0;
    int64_t done = 0;
    const char *dst;
    char *buf;
    if (!from || !to) return fail(ERROR_PATH_NOT_FOUND);
    in = open(map_path(from, a), O_RDONLY | O_CLOEXEC);
    if (in < 0) return fail(win_error(errno));
    dst = map_path(to, b);
    fstat(in, &st);
    out = open(dst, O_WRONLY | O_CREAT | O_TRUNC | O_CLOEXEC | ((flags & 1) ? O_EXCL : 0), 0666);
    if (out < 0) { int e = win_error(errno); close(in); return fail(e == ERROR_FILE_NOT_FOUND ? ERROR_PATH_NOT_FOUND : e); }
    buf = malloc(chunk);

    if (progress) r = progress(st.st_size, 0, st.st_size, 0, 1, 1 /* CALLBACK_STREAM_SWITCH */, in, out, data);
    while (buf && (r == 0 || r == 3)) {
        if (r == 3) quiet = 1; /* PROGRESS_QUIET */
        ssize_t n = read(in, buf, chunk), put = 0;
        if (n < 0 && errno == EINTR) continue;
        if (n <= 0) break;
        while (put < n) {
            ssize_t w = write(out, buf + put, n - put);
            if (w < 0 && errno == EINTR) continue;
            if (w < 0) { int e = win_error(errno); free(buf); close(in); close(out); unlink(dst); return fail(e); }
            put += w;
        }
        done += n;
        if (cancel && *cancel) r = 1;
        else if (progress && !quiet)
            r = progress(st.st_size, done, st.st_size, done, 1, 0 /* CALLBACK_CHUNK_FINISHED */, in, out, data);
    }
    free(buf);
    close(in);
    if (r == 1 || r == 2 || done != st.st_size) { /* PROGRESS_CANCEL deletes the copy, PROGRESS_STOP keeps it */
        close(out);
        if (r != 2) unlink(dst);
        return fail(r == 1 || r == 2 ? ERROR_REQUEST_ABORTED : ERROR_GEN_FAILURE);
    }
    /* like Windows, the copy gets the source's last-write time and attributes */
    struct timespec times[2] = {st.st_atim, st.st_mtim};
    futimens(out, times);
    fchmod(out, st.st_mode & 07777);
    close(out);
    return 1;
}

long SetVolumeLabelA(const char *root, const char *label)
{
    char p[PATH_MAX];
    char letter = stick_root(root);
    FILE *f;
    if (!letter || !stick_file(letter, ".label", p)) return fail(ERROR_PATH_NOT_FOUND);
    if (!label || !*label) return unlink(p) == 0 || errno == ENOENT ? 1 : fail(win_error(errno));
    if (!(f = fopen(p, "w"))) return fail(win_error(errno));
    fputs(label, f);
    return fclose(f) == 0 ? 1 : fail(win_error(errno));
}

long GetDriveTypeA(const char *root)
{
    char m[PATH_MAX];
    struct stat st;
    if (!root) return 3;
    if (stick_root(root)) return 2;                                                 /* DRIVE_REMOVABLE */
    return stat(map_path(root, m), &st) == 0 && S_ISDIR(st.st_mode) ? 3 : 1; /* DRIVE_FIXED, DRIVE_NO_ROOT_DIR */
}

int GetLastError(void) { return last_error; }

/* user32: no key is ever down */
long GetAsyncKeyState(long key) { (void)key; return 0; }

/* ---------------------------------------------------------------- oem_usb_support.dll */

/* the hub: (hardware id, location) of each hub device, and the location of each port below it */
static const char *hub7[][2] = {{"USB\\VID_2109&PID_2812\\HUB-01-02", "01-02"},
                                {"USB\\VID_2109&PID_2812\\HUB-01-02-01", "01-02-01"}};
static const char *ports7[] = {"01-02-01-01", "01-02-01-02", "01-02-01-03", "01-02-01-04",
                               "01-02-02", "01-02-03", "01-02-04"};
static const char *hub10[][2] = {{"USB\\VID_2109&PID_2813\\HUB-01-02", "01-02"},
                                 {"USB\\VID_2109&PID_2813\\HUB-01-02-03", "01-02-03"},
                                 {"USB\\VID_2109&PID_2813\\HUB-01-02-04", "01-02-04"}};
static const char *ports10[] = {"01-02-04-04", "01-02-04-03", "01-02-04-02", "01-02-04-01", "01-02-02",
                                "01-02-01", "01-02-03-04", "01-02-03-03", "01-02-03-02", "01-02-03-01"};

static int hub_is_10(void)
{
    const char *h = getenv("USBCOPY_HUB");
    return h && strcmp(h, "10") == 0;
}

/* Records of fields, each field followed by "|#X#|":
 *   3 hubs:   hardware id | description | location | ports | USB version
 *   4 sticks: device instance id USB\VID_..&PID_..\<serial> | description | location | disk id
 *   5 drives: type | root "E:\" | disk id USBSTOR\...\<serial>&0
 *   6 the physical drive of drive index extra: "\\.\PhysicalDriveN" ("" without such a stick)
 * Sticks on ports 1..7 (or 1..10) are below the hub; other letters sit on a root port of bus 02.
 * The string is malloc'ed: Mono frees a returned string with g_free (free). */
char *Get_USB_Information2(int update, int command, int extra)
{
    char *s = NULL;
    size_t len = 0;
    FILE *f = open_memstream(&s, &len);
    int ten = hub_is_10(), nports = ten ? 10 : 7;
    (void)update;
    if (command == 3) {
        int n = ten ? 3 : 2;
        for (int i = 0; i < n; i++)
            fprintf(f, "%s|#X#|Generic USB Hub|#X#|%s|#X#|4|#X#|2.0|#X#|", ten ? hub10[i][0] : hub7[i][0],
                    ten ? hub10[i][1] : hub7[i][1]);
    }
    for (char l = 'A'; (command == 4 || command == 5) && l <= 'Z'; l++) {
        if (!stick_present(l)) continue;
        int port = l - 'D';
        char loc[16];
        if (port >= 1 && port <= nports) snprintf(loc, sizeof loc, "%s", ten ? ports10[port - 1] : ports7[port - 1]);
        else snprintf(loc, sizeof loc, "02-%02d", l - 'A' + 1);
        if (command == 4)
            fprintf(f, "USB\\VID_FFFF&PID_0001\\USBCOPYSTICK%c|#X#|USB Mass Storage Device|#X#|%s|#X#|"
                       "USBSTOR\\DISK&VEN_USBCOPY&PROD_STICK&REV_1.00\\USBCOPYSTICK%c&0|#X#|", l, loc, l);
        else
            fprintf(f, "Removable|#X#|%c:\\|#X#|USBSTOR\\DISK&VEN_USBCOPY&PROD_STICK&REV_1.00\\USBCOPYSTICK%c&0|#X#|",
                    l, l);
    }
    if (command == 6 && extra >= 0 && extra < 26 && stick_present('A' + extra))
        fprintf(f, "\\\\.\\PhysicalDrive%d", extra);
    fclose(f);
    return s;
}

/* 0: the files are byte for byte the same; 2: they differ; -1/-2: the first/second cannot be read.
 * port and ext (always True) change nothing. */
int CheckFilesEqual(int port, const char *path1, const char *path2, int ext)
{
    char a[PATH_MAX], b[PATH_MAX], x[65536], y[65536];
    int f1, f2, r = 0;
    struct stat s1, s2;
    (void)port; (void)ext;
    if (!path1 || (f1 = open(map_path(path1, a), O_RDONLY | O_CLOEXEC)) < 0) return -1;
    if (!path2 || (f2 = open(map_path(path2, b), O_RDONLY | O_CLOEXEC)) < 0) { close(f1); return -2; }
    if (fstat(f1, &s1) != 0 || fstat(f2, &s2) != 0 || s1.st_size != s2.st_size) r = 2;
    while (r == 0) {
        ssize_t n = read(f1, x, sizeof x), got = 0;
        if (n < 0) { r = -1; break; }
        if (n == 0) break;
        while (got < n) {
            ssize_t m = read(f2, y + got, n - got);
            if (m <= 0) { r = m < 0 ? -2 : 2; break; }
            got += m;
        }
        if (r == 0 && memcmp(x, y, n) != 0) r = 2;
    }
    close(f1);
    close(f2);
    return r;
}

/* clusters (of held_unit bytes) that the files below a folder take, each file in whole clusters */
static __thread uint64_t held, held_unit;
static int hold(const char *p, const struct stat *st, int type, struct FTW *ftw)
{
    (void)p; (void)ftw;
    if (type == FTW_F) held += (st->st_size + held_unit - 1) / held_unit;
    return 0;
}

/* like GetDiskFreeSpace for the stick with drive index drive (E = 4): sectors per cluster, bytes per
 * sector, free clusters and all clusters. The cluster is that of the file system that holds the stick's
 * folder; the stick's size is that of its raw volume X.img, and its free space that size less what its
 * folder holds. Without X.img: the size and free space of that file system. */
long Get_PDI(int drive, int32_t *sectors_per_cluster, int32_t *bytes_per_sector, int32_t *free_clusters,
             int32_t *clusters)
{
    char p[PATH_MAX], img[PATH_MAX];
    struct statvfs v;
    struct stat st;
    if (drive < 0 || drive >= 26 || !stick_present('A' + drive) || !stick_file('A' + drive, "", p) ||
        statvfs(p, &v) != 0)
        return fail(ERROR_PATH_NOT_FOUND);
    uint64_t cluster = v.f_frsize >= SECTOR ? v.f_frsize : SECTOR;
    uint64_t free = (uint64_t)v.f_bavail * v.f_frsize / cluster, all = (uint64_t)v.f_blocks * v.f_frsize / cluster;
    if (stick_file('A' + drive, ".img", img) && stat(img, &st) == 0) {
        held = 0;
        held_unit = cluster;
        nftw(p, hold, 16, FTW_PHYS);
        all = st.st_size / cluster;
        free = all > held ? all - held : 0;
    }
    *sectors_per_cluster = cluster / SECTOR;
    *bytes_per_sector = SECTOR;
    *free_clusters = free > INT32_MAX ? INT32_MAX : free;
    *clusters = all > INT32_MAX ? INT32_MAX : all;
    return 1;
}

/* sectors written through WriteFile to the raw volume of the stick on port (E = 1), since the first
 * write through its latest handle; -port: the sectors read from it (verify) the same way */
int32_t GetWriteProgress(int32_t port)
{
    int p = port < 0 ? -port : port, i = 'D' + p - 'A';
    int64_t n;
    if (p < 1 || i >= 26) return 0;
    pthread_mutex_lock(&lock);
    n = (port < 0 ? verified[i] : written[i]) / SECTOR;
    pthread_mutex_unlock(&lock);
    return n > INT32_MAX ? INT32_MAX : (int32_t)n;
}
