/*
 * Stand-in for the Windows kernel32 functions that MM2HACK declares, built on Linux into
 * libkernel32.so beside MM2HACK.exe for Mono (MM2HACK.exe.config maps "kernel32" to it).
 * The INI functions read and write the named file, a backslash counting as a path separator;
 * section and key names match without regard to case. A process handle is the process id,
 * and its memory is read and written through /proc/<pid>/mem.
 */
#include <errno.h>
#include <fcntl.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <unistd.h>

#define MAX_INI 65536

/* Loads the whole file into buf, with '\\' turned into '/' in its name; an absent file reads as empty. */
static size_t load(const char *file, char *path, char *buf)
{
    size_t n = 0;
    strncpy(path, file, 4095);
    path[4095] = 0;
    for (char *p = path; *p; p++)
        if (*p == '\\') *p = '/';
    FILE *f = fopen(path, "rb");
    if (f) {
        n = fread(buf, 1, MAX_INI - 1, f);
        fclose(f);
    }
    buf[n] = 0;
    return n;
}

/* Trims spaces and tabs from both ends of the span [*s, *e). */
static void trim(const char **s, const char **e)
{
    while (*s < *e && (**s == ' ' || **s == '\t')) (*s)++;
    while (*e > *s && ((*e)[-1] == ' ' || (*e)[-1] == '\t' || (*e)[-1] == '\r')) (*e)--;
}

/* Whether the span [s, e) equals name, without regard to case. */
static int same(const char *s, const char *e, const char *name)
{
    return (size_t)(e - s) == strlen(name) && strncasecmp(s, name, e - s) == 0;
}

/*
 * Finds the key in the section. On return *sec_end is where the section ends (or the end of the
 * text, with *found_sec 0 when the section is absent); when the key is there, its line is
 * [*line, *line_end) and its value [*val, *val_end), and 1 is returned.
 */
static int find(const char *buf, const char *section, const char *key, int *found_sec,
                const char **sec_end, const char **line, const char **line_end,
                const char **val, const char **val_end)
{
    int in_sec = 0;
    *found_sec = 0;
    *sec_end = buf + strlen(buf);
    for (const char *p = buf; *p; ) {
        const char *eol = strchr(p, '\n');
        const char *next = eol ? eol + 1 : p + strlen(p);
        const char *s = p, *e = eol ? eol : next;
        trim(&s, &e);
        if (s < e && *s == '[') {
            const char *close = memchr(s, ']', e - s);
            if (in_sec) { *sec_end = p; return 0; }
            if (close) {
                const char *ns = s + 1, *ne = close;
                trim(&ns, &ne);
                in_sec = same(ns, ne, section);
                *found_sec |= in_sec;
            }
        } else if (in_sec && s < e && *s != ';') {
            const char *eq = memchr(s, '=', e - s);
            if (eq) {
                const char *ks = s, *ke = eq, *vs = eq + 1, *ve = e;
                trim(&ks, &ke);
                trim(&vs, &ve);
                if (same(ks, ke, key)) {
                    *line = p; *line_end = next; *val = vs; *val_end = ve;
                    return 1;
                }
            }
        }
        p = next;
    }
    return 0;
}

/* Copies the value, or the default, into ret (at most size - 1 characters) and returns its length. */
int GetPrivateProfileString(const char *app, const char *key, const char *def, char *ret, int size,
                            const char *file)
{
    char *buf = malloc(MAX_INI), path[4096];
    const char *se, *ls, *le, *vs, *ve;
    int fs, n = 0;
    load(file, path, buf);
    if (!find(buf, app, key, &fs, &se, &ls, &le, &vs, &ve)) {
        vs = def ? def : "";
        ve = vs + strlen(vs);
    }
    if (ve - vs >= 2 && (*vs == '"' || *vs == '\'') && ve[-1] == *vs) { vs++; ve--; }
    if (size > 0) {
        n = (int)(ve - vs) < size - 1 ? (int)(ve - vs) : size - 1;
        memcpy(ret, vs, n);
        ret[n] = 0;
    }
    free(buf);
    return n;
}

int GetPrivateProfileIntA(const char *app, const char *key, int def, const char *file)
{
    char val[256];
    if (GetPrivateProfileString(app, key, "", val, sizeof val, file) == 0) return def;
    return (int)strtol(val, NULL, 10);
}

/* Sets key=value in the section, adding the section or the key where missing; the rest stays. */
int WritePrivateProfileStringA(const char *app, const char *key, const char *value, const char *file)
{
    char *buf = malloc(MAX_INI), path[4096];
    const char *se, *ls, *le, *vs, *ve;
    int fs, ok;
    size_t n = load(file, path, buf);
    int found = find(buf, app, key, &fs, &se, &ls, &le, &vs, &ve);
    FILE *f = fopen(path, "wb");
    if (!f) { free(buf); return 0; }
    if (found) {
        fwrite(buf, 1, ls - buf, f);
        fprintf(f, "%s=%s\r\n", key, value);
        fputs(le, f);
    } else {
        fwrite(buf, 1, se - buf, f);
        if (se > buf && se[-1] != '\n') fputs("\r\n", f);
        if (!fs) fprintf(f, "[%s]\r\n", app);
        fprintf(f, "%s=%s\r\n", key, value);
        fwrite(se, 1, buf + n - se, f);
    }
    ok = fclose(f) == 0;
    free(buf);
    return ok;
}

void *OpenProcess(int access, int inherit, int pid)
{
    return (void *)(intptr_t)pid;
}

/* Reads or writes size bytes at addr in the process behind the handle; returns 0 with errno set on failure. */
static int transfer(void *process, void *addr, void *buf, int size, size_t *done, int writing)
{
    char path[64];
    snprintf(path, sizeof path, "/proc/%d/mem", (int)(intptr_t)process);
    int fd = open(path, writing ? O_RDWR : O_RDONLY);
    if (fd < 0) return 0;
    ssize_t n = writing ? pwrite(fd, buf, size, (off_t)(uintptr_t)addr)
                        : pread(fd, buf, size, (off_t)(uintptr_t)addr);
    int err = errno;
    close(fd);
    if (done) *done = n < 0 ? 0 : (size_t)n;
    if (n != size) { errno = n < 0 ? err : EIO; return 0; }
    return 1;
}

int ReadProcessMemory(void *process, void *addr, void *buf, int size, size_t *read)
{
    return transfer(process, addr, buf, size, read, 0);
}

int WriteProcessMemory(void *process, void *addr, void *buf, int size, size_t *written)
{
    return transfer(process, addr, buf, size, written, 1);
}
