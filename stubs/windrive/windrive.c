/* Stand-in for the Windows drive under Mono (preloaded with LD_PRELOAD).
 * Maps the Windows paths the programs use before they reach Linux:
 *   C:\Stocks8\x.txt (also /cwd/C:\Stocks8\x from GetFullPath) -> $WINDRIVE_ROOT/c/Stocks8/x.txt
 *   \liquor\out1\x (the handheld's root)                      -> $WINDRIVE_ROOT/c/liquor/out1/x
 *   /Stocks8/x, when Linux has no /Stocks8                    -> $WINDRIVE_ROOT/c/Stocks8/x
 *   backup\liquor (relative)                                   -> backup/liquor
 * An existing file or folder is found whatever its letter case, and a mapped mkdir makes the
 * missing parent folders. Paths with no backslash and no drive letter pass as they are. */
#define _GNU_SOURCE
#include <dlfcn.h>
#include <dirent.h>
#include <errno.h>
#include <fcntl.h>
#include <limits.h>
#include <stdarg.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <sys/stat.h>
#include <sys/statfs.h>
#include <sys/statvfs.h>
#include <sys/time.h>
#include <unistd.h>
#include <utime.h>

#define REAL(name) static __typeof__(name) *real_##name; \
    if (!real_##name) real_##name = (__typeof__(name) *)dlsym(RTLD_NEXT, #name)

static const char *drive_root(void)
{
    const char *r = getenv("WINDRIVE_ROOT");
    return r && *r ? r : "/tmp/windrive";
}

/* Replaces each component that does not exist by an entry of its folder that differs only in
 * letter case. */
static void fold_case(char *p)
{
    char *slash = p;
    struct stat st;
    int (*real_stat)(const char *, struct stat *) = dlsym(RTLD_NEXT, "stat");
    DIR *(*real_opendir)(const char *) = dlsym(RTLD_NEXT, "opendir");

    while (slash) {
        char *next = strchr(slash + 1, '/');
        if (next) *next = 0;
        if (slash != p && real_stat(p, &st) != 0) {
            char *name = strrchr(p, '/') + 1;
            struct dirent *e = NULL;
            DIR *d;
            name[-1] = 0;
            d = real_opendir(name - 1 == p ? "/" : p);
            name[-1] = '/';
            if (d) {
                while ((e = readdir(d)))
                    if (strcasecmp(e->d_name, name) == 0) { strcpy(name, e->d_name); break; }
                closedir(d);
            }
            if (!e) { if (next) *next = '/'; return; }
        }
        if (next) *next = '/';
        slash = next;
    }
}

/* Returns the Linux path for path in buf, or path itself when nothing needs mapping. */
static const char *map(const char *path, char *buf)
{
    const char *win = NULL, *s;
    char cwd[PATH_MAX];
    size_t n, rootlen = strlen(drive_root());
    int under_root;

    if (!path) return path;
    under_root = strncmp(path, drive_root(), rootlen) == 0 && path[rootlen] == '/';
    for (s = path; *s; s++)
        if (((s[1] == ':' && (s[2] == '\\' || s[2] == '/')) && ((s[0] | 32) >= 'a' && (s[0] | 32) <= 'z'))
            && (s == path || s[-1] == '/')) { win = s; break; }
    if (!win && !strchr(path, '\\') && !under_root) {
        /* Mono's shell execute strips the drive letter itself: /Stocks8/x is C:\Stocks8\x when
         * Linux has no /Stocks8. */
        struct stat st;
        int (*real_stat)(const char *, struct stat *) = dlsym(RTLD_NEXT, "stat");
        const char *end = path[0] == '/' ? strchr(path + 1, '/') : NULL;
        if (!end || end == path + 1) return path;
        snprintf(buf, PATH_MAX, "%.*s", (int)(end - path), path);
        if (real_stat(buf, &st) == 0) return path;
        snprintf(buf, PATH_MAX, "%s/c%s", drive_root(), path);
    } else if (win) {
        snprintf(buf, PATH_MAX, "%s/%c/%s", drive_root(), win[0] | 32, win + 3);
    } else if (path[0] == '\\') {
        snprintf(buf, PATH_MAX, "%s/c/%s", drive_root(), path + 1);
    } else if (getcwd(cwd, sizeof cwd) && (n = strlen(cwd)) && strncmp(path, cwd, n) == 0
               && path[n] == '/' && path[n + 1] == '\\') {
        snprintf(buf, PATH_MAX, "%s/c/%s", drive_root(), path + n + 2);
    } else {
        snprintf(buf, PATH_MAX, "%s", path);
    }
    for (char *c = buf; *c; c++) if (*c == '\\') *c = '/';
    if (buf[0] == '/') fold_case(buf);
    return buf;
}

static void make_parents(const char *p)
{
    char buf[PATH_MAX];
    int (*real_mkdir)(const char *, mode_t) = dlsym(RTLD_NEXT, "mkdir");
    snprintf(buf, sizeof buf, "%s", p);
    for (char *c = buf + 1; *c; c++)
        if (*c == '/') { *c = 0; real_mkdir(buf, 0777); *c = '/'; }
}

#define MAP1(p) char b_##p[PATH_MAX]; p = map(p, b_##p)

int open(const char *path, int flags, ...)
{
    mode_t mode = 0; va_list ap; REAL(open);
    va_start(ap, flags); if (flags & (O_CREAT | O_TMPFILE)) mode = va_arg(ap, mode_t); va_end(ap);
    MAP1(path); return real_open(path, flags, mode);
}
int open64(const char *path, int flags, ...)
{
    mode_t mode = 0; va_list ap; REAL(open64);
    va_start(ap, flags); if (flags & (O_CREAT | O_TMPFILE)) mode = va_arg(ap, mode_t); va_end(ap);
    MAP1(path); return real_open64(path, flags, mode);
}
int __open_2(const char *path, int flags) { REAL(__open_2); MAP1(path); return real___open_2(path, flags); }
int creat(const char *path, mode_t m) { REAL(creat); MAP1(path); return real_creat(path, m); }
FILE *fopen(const char *path, const char *m) { REAL(fopen); MAP1(path); return real_fopen(path, m); }
FILE *fopen64(const char *path, const char *m) { REAL(fopen64); MAP1(path); return real_fopen64(path, m); }
int stat(const char *path, struct stat *st) { REAL(stat); MAP1(path); return real_stat(path, st); }
int lstat(const char *path, struct stat *st) { REAL(lstat); MAP1(path); return real_lstat(path, st); }
int stat64(const char *path, struct stat64 *st) { REAL(stat64); MAP1(path); return real_stat64(path, st); }
int lstat64(const char *path, struct stat64 *st) { REAL(lstat64); MAP1(path); return real_lstat64(path, st); }
int fstatat(int fd, const char *path, struct stat *st, int fl) { REAL(fstatat); MAP1(path); return real_fstatat(fd, path, st, fl); }
int rmdir(const char *path) { REAL(rmdir); MAP1(path); return real_rmdir(path); }
int unlink(const char *path) { REAL(unlink); MAP1(path); return real_unlink(path); }
DIR *opendir(const char *path) { REAL(opendir); MAP1(path); return real_opendir(path); }
int chdir(const char *path) { REAL(chdir); MAP1(path); return real_chdir(path); }
int chmod(const char *path, mode_t m) { REAL(chmod); MAP1(path); return real_chmod(path, m); }
int truncate(const char *path, off_t l) { REAL(truncate); MAP1(path); return real_truncate(path, l); }
ssize_t readlink(const char *path, char *out, size_t n) { REAL(readlink); MAP1(path); return real_readlink(path, out, n); }
char *realpath(const char *path, char *out) { REAL(realpath); MAP1(path); return real_realpath(path, out); }
int utime(const char *path, const struct utimbuf *t) { REAL(utime); MAP1(path); return real_utime(path, t); }
int utimes(const char *path, const struct timeval t[2]) { REAL(utimes); MAP1(path); return real_utimes(path, t); }
int lutimes(const char *path, const struct timeval t[2]) { REAL(lutimes); MAP1(path); return real_lutimes(path, t); }
int utimensat(int fd, const char *path, const struct timespec t[2], int fl) { REAL(utimensat); MAP1(path); return real_utimensat(fd, path, t, fl); }
int statfs(const char *path, struct statfs *s) { REAL(statfs); MAP1(path); return real_statfs(path, s); }
int statvfs(const char *path, struct statvfs *s) { REAL(statvfs); MAP1(path); return real_statvfs(path, s); }
/* A file of the drive has no execute bit to lack, as on Windows, and exec'ing one that is no program
 * opens it in the program its type is associated with, as the Windows shell does: xdg-open (the
 * viewer stand-in, stubs/viewer). Mono's shell execute reaches a document this way. */
static int is_file(const char *path) { struct stat st; return stat(path, &st) == 0 && S_ISREG(st.st_mode); }
int access(const char *path, int m)
{
    const char *given = path;
    REAL(access);
    MAP1(path);
    if (path != given && (m & X_OK) && real_access(path, m) != 0 && is_file(path)) m &= ~X_OK;
    return real_access(path, m);
}
int execve(const char *path, char *const a[], char *const e[])
{
    const char *given = path;
    char *open_with[] = { "xdg-open", NULL, NULL };
    REAL(execve); REAL(execvp);
    MAP1(path);
    real_execve(path, a, e);
    if (errno == EACCES && path != given && is_file(path)) {
        open_with[1] = (char *)path;
        real_execvp(open_with[0], open_with);
    }
    return -1;
}
int execvp(const char *path, char *const a[]) { REAL(execvp); MAP1(path); return real_execvp(path, a); }
int mkdir(const char *path, mode_t m)
{
    const char *given = path;
    REAL(mkdir);
    MAP1(path);
    if (path != given) make_parents(path);
    return real_mkdir(path, m);
}
int rename(const char *from, const char *to) { REAL(rename); MAP1(from); MAP1(to); return real_rename(from, to); }
int link(const char *from, const char *to) { REAL(link); MAP1(from); MAP1(to); return real_link(from, to); }
int symlink(const char *from, const char *to) { REAL(symlink); MAP1(to); return real_symlink(from, to); }
