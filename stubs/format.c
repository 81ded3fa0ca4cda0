/*
 * format.c - stand-in for the Windows formatter format.com (built as stubs/bin/format.com), which
 * datacopy*.Formatieren starts through Process.Start as
 *   format.com X: /FS:<file system> [/Q] [/A:<cluster size>] /V:<label> /Y
 * The stick X:\ is the folder $USBCOPY_DRIVES/X (see stubs/win32.c). Formatting empties that folder and
 * stores the label in $USBCOPY_DRIVES/X.label (an empty /V: leaves the stick without a label).
 * /FS, /Q, /A and /Y are accepted and change nothing. Exit code 0, or 4 when there is no such stick.
 *
 * Build: gcc -O2 -o stubs/bin/format.com stubs/format.c
 */
#define _XOPEN_SOURCE 700
#include <ctype.h>
#include <ftw.h>
#include <limits.h>
#include <stdio.h>
#include <stdlib.h>
#include <sys/stat.h>
#include <unistd.h>

static int writable(const char *p, const struct stat *st, int type, struct FTW *f)
{
    (void)f;
    if (type == FTW_D) chmod(p, st->st_mode | S_IWUSR | S_IXUSR);
    return 0;
}

static int drop(const char *p, const struct stat *st, int type, struct FTW *f)
{
    (void)st; (void)type;
    return f->level > 0 && remove(p) != 0;
}

int main(int argc, char **argv)
{
    char drive = 0, dir[PATH_MAX], labelfile[PATH_MAX + 8];
    const char *label = "", *drives = getenv("USBCOPY_DRIVES");
    struct stat st;
    for (int i = 1; i < argc; i++) {
        const char *a = argv[i];
        if (isalpha((unsigned char)a[0]) && a[1] == ':' && (!a[2] || (a[2] == '\\' && !a[3])))
            drive = toupper((unsigned char)a[0]);
        else if (a[0] == '/' && toupper((unsigned char)a[1]) == 'V' && a[2] == ':')
            label = a + 3;
    }
    if (!drive || !drives || snprintf(dir, sizeof dir, "%s/%c", drives, drive) >= (int)sizeof dir ||
        stat(dir, &st) != 0 || !S_ISDIR(st.st_mode)) {
        fputs("Invalid drive specification.\n", stderr);
        return 4;
    }
    if (nftw(dir, writable, 16, FTW_PHYS) != 0 || nftw(dir, drop, 16, FTW_PHYS | FTW_DEPTH) != 0) {
        perror("format");
        return 4;
    }
    snprintf(labelfile, sizeof labelfile, "%s.label", dir);
    if (*label) {
        FILE *f = fopen(labelfile, "w");
        if (!f || fputs(label, f) < 0 || fclose(f) != 0) { perror("format"); return 4; }
    } else
        unlink(labelfile);
    puts("Format complete.");
    return 0;
}
