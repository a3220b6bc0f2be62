/*
 * Stand-in for what Windows gives the program and Mono does not (a native library, since a
 * Windows DLL is replaced only by a native library):
 * - Kernel32's GetPrivateProfileStringA and WritePrivateProfileStringA over real .ini files;
 * - Windows paths for every file call of the process (loaded with LD_PRELOAD): a drive "X:"
 *   at the start of a path or after a "/" is rooted at the folder named by DRIVE_C, and every
 *   backslash becomes "/";
 * - gdi32's CreateSolidBrush, SelectObject, ExtFloodFill and DeleteObject as a plain stand-in:
 *   GDI is the Windows renderer and is not rebuilt, so ExtFloodFill does no fill and returns 0.
 */
#define _GNU_SOURCE
#include <ctype.h>
#include <dirent.h>
#include <dlfcn.h>
#include <fcntl.h>
#include <limits.h>
#include <stdarg.h>
#include <stdint.h>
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

/* ---- Windows paths ---- */

/* Gives the path to use: p itself, or its mapping written into out (PATH_MAX bytes). */
static const char *map_path(const char *p, char *out)
{
    const char *rest = NULL;
    size_t i, n;
    if (p == NULL)
        return p;
    for (i = 0; p[i] != '\0'; i++) {
        if (isalpha((unsigned char)p[i]) && p[i + 1] == ':' && (i == 0 || p[i - 1] == '/')
            && (p[i + 2] == '\\' || p[i + 2] == '/' || p[i + 2] == '\0')) {
            rest = p + i + 2;
            break;
        }
    }
    if (rest == NULL && strchr(p, '\\') == NULL)
        return p;
    out[0] = '\0';
    if (rest != NULL) {
        const char *drive = getenv("DRIVE_C");
        snprintf(out, PATH_MAX, "%s", drive != NULL ? drive : "");
    } else {
        rest = p;
    }
    n = strlen(out);
    for (; *rest != '\0' && n < PATH_MAX - 1; rest++)
        out[n++] = *rest == '\\' ? '/' : *rest;
    out[n] = '\0';
    return out;
}

#define REAL(name) static __typeof__(name) *real; if (!real) real = dlsym(RTLD_NEXT, #name)
#define MAP(var) char var##_buf[PATH_MAX]; const char *var##_m = map_path(var, var##_buf)

int open(const char *path, int flags, ...)
{
    mode_t mode = 0;
    REAL(open);
    MAP(path);
    if (flags & (O_CREAT | O_TMPFILE)) {
        va_list ap;
        va_start(ap, flags);
        mode = va_arg(ap, mode_t);
        va_end(ap);
    }
    return real(path_m, flags, mode);
}

int open64(const char *path, int flags, ...)
{
    mode_t mode = 0;
    REAL(open64);
    MAP(path);
    if (flags & (O_CREAT | O_TMPFILE)) {
        va_list ap;
        va_start(ap, flags);
        mode = va_arg(ap, mode_t);
        va_end(ap);
    }
    return real(path_m, flags, mode);
}

FILE *fopen(const char *path, const char *how) { REAL(fopen); MAP(path); return real(path_m, how); }
FILE *fopen64(const char *path, const char *how) { REAL(fopen64); MAP(path); return real(path_m, how); }
int stat(const char *path, struct stat *st) { REAL(stat); MAP(path); return real(path_m, st); }
int lstat(const char *path, struct stat *st) { REAL(lstat); MAP(path); return real(path_m, st); }
int access(const char *path, int how) { REAL(access); MAP(path); return real(path_m, how); }
int mkdir(const char *path, mode_t mode) { REAL(mkdir); MAP(path); return real(path_m, mode); }
int rmdir(const char *path) { REAL(rmdir); MAP(path); return real(path_m); }
int unlink(const char *path) { REAL(unlink); MAP(path); return real(path_m); }
int remove(const char *path) { REAL(remove); MAP(path); return real(path_m); }
DIR *opendir(const char *path) { REAL(opendir); MAP(path); return real(path_m); }
int chdir(const char *path) { REAL(chdir); MAP(path); return real(path_m); }
int chmod(const char *path, mode_t mode) { REAL(chmod); MAP(path); return real(path_m, mode); }
int utime(const char *path, const struct utimbuf *t) { REAL(utime); MAP(path); return real(path_m, t); }
int utimes(const char *path, const struct timeval t[2]) { REAL(utimes); MAP(path); return real(path_m, t); }
int statfs(const char *path, struct statfs *st) { REAL(statfs); MAP(path); return real(path_m, st); }
int statvfs(const char *path, struct statvfs *st) { REAL(statvfs); MAP(path); return real(path_m, st); }
char *realpath(const char *path, char *res) { REAL(realpath); MAP(path); return real(path_m, res); }

ssize_t readlink(const char *path, char *buf, size_t size)
{
    REAL(readlink);
    MAP(path);
    return real(path_m, buf, size);
}

int rename(const char *from, const char *to)
{
    REAL(rename);
    MAP(from);
    MAP(to);
    return real(from_m, to_m);
}

int link(const char *from, const char *to)
{
    REAL(link);
    MAP(from);
    MAP(to);
    return real(from_m, to_m);
}

int symlink(const char *from, const char *to)
{
    REAL(symlink);
    MAP(from);
    MAP(to);
    return real(from_m, to_m);
}

/* ---- Kernel32: .ini files ---- */

static char *trim(char *s)
{
    char *end;
    while (isspace((unsigned char)*s))
        s++;
    end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1]))
        *--end = '\0';
    return s;
}

/* Section name of a "[name]" line (cut in place), or NULL for another line. */
static char *section_of(char *line)
{
    char *s = trim(line), *end;
    if (*s != '[' || (end = strchr(s, ']')) == NULL)
        return NULL;
    *end = '\0';
    return trim(s + 1);
}

/* Key of a "key=value" line (cut in place, value in *value), or NULL for another line. */
static char *key_of(char *line, char **value)
{
    char *eq = strchr(line, '=');
    if (eq == NULL)
        return NULL;
    *eq = '\0';
    *value = trim(eq + 1);
    return trim(line);
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *deflt,
                             char *buffer, short size, const char *file)
{
    char line[4096], path_buf[PATH_MAX], found[4096];
    const char *value = deflt != NULL ? deflt : "";
    int in_section = 0, n;
    FILE *f = fopen(map_path(file, path_buf), "r");
    if (f != NULL) {
        while (fgets(line, sizeof line, f) != NULL) {
            char *name, *val;
            line[strcspn(line, "\r\n")] = '\0';
            if ((name = section_of(strcpy(found, line))) != NULL) {
                in_section = strcasecmp(name, section) == 0;
            } else if (in_section && (name = key_of(line, &val)) != NULL
                       && key != NULL && strcasecmp(name, key) == 0) {
                value = strcpy(found, val);
                break;
            }
        }
        fclose(f);
    }
    if (size <= 0)
        return 0;
    n = (int)strlen(value);
    if (n > size - 1)
        n = size - 1;
    memcpy(buffer, value, n);
    buffer[n] = '\0';
    return n;
}

long WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                                const char *file)
{
    char path_buf[PATH_MAX], line[4096], copy[4096], *text = NULL;
    size_t len = 0;
    int in_section = 0, done = 0, seen = 0;
    const char *path = map_path(file, path_buf);
    FILE *out, *f = fopen(path, "r");
    FILE *mem = open_memstream(&text, &len);
    if (mem == NULL)
        return 0;
    while (f != NULL && fgets(line, sizeof line, f) != NULL) {
        char *name, *val;
        line[strcspn(line, "\r\n")] = '\0';
        if ((name = section_of(strcpy(copy, line))) != NULL) {
            if (in_section && !done) {
                fprintf(mem, "%s=%s\n", key, value);
                done = 1;
            }
            in_section = strcasecmp(name, section) == 0;
            seen |= in_section;
        } else if (in_section && !done && (name = key_of(strcpy(copy, line), &val)) != NULL
                   && strcasecmp(name, key) == 0) {
            fprintf(mem, "%s=%s\n", name, value);
            done = 1;
            continue;
        }
        fprintf(mem, "%s\n", line);
    }
    if (f != NULL)
        fclose(f);
    if (!done) {
        if (!seen)
            fprintf(mem, "[%s]\n", section);
        fprintf(mem, "%s=%s\n", key, value);
    }
    fclose(mem);
    out = fopen(path, "w");
    if (out != NULL) {
        fwrite(text, 1, len, out);
        fclose(out);
    }
    free(text);
    return out != NULL;
}

/* ---- gdi32: a plain stand-in ---- */

static void *selected;

void *CreateSolidBrush(int color) { return (void *)(intptr_t)(0x10000000 | (color & 0xFFFFFF)); }

void *SelectObject(void *hdc, void *object)
{
    void *previous = selected;
    (void)hdc;
    selected = object;
    return previous;
}

int DeleteObject(void *object) { (void)object; return 1; }

int ExtFloodFill(void *hdc, int x, int y, int color, int type)
{
    (void)hdc; (void)x; (void)y; (void)color; (void)type;
    return 0;
}
