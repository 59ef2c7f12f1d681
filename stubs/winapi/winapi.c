/*
 * Stand-in for the Windows DLLs the programs call (kernel32, winmm): one small library,
 * built with the machine's gcc and mapped to those DLL names by each program's App.config
 * (<dllmap ... os="!windows"/>). It serves only the entry points the code declares and calls.
 */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>

/* ---- winmm: millisecond timer ---- */

unsigned int timeGetTime(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return (unsigned int)(ts.tv_sec * 1000u + ts.tv_nsec / 1000000u);
}

int timeBeginPeriod(int period) { (void)period; return 0; }
int timeEndPeriod(int period) { (void)period; return 0; }

/* ---- kernel32: process priority ---- */

int GetCurrentProcess(void) { return -1; } /* the pseudo handle of the calling process */
int SetPriorityClass(int process, int priorityClass) { (void)process; (void)priorityClass; return 1; }

/* ---- kernel32: INI files ---- */

/* Paths may hold backslashes: they name the same file with slashes. */
static char *unix_path(const char *path)
{
    char *p = strdup(path), *c;
    for (c = p; *c; c++) if (*c == '\\') *c = '/';
    return p;
}

static char *trim(char *s)
{
    char *e;
    while (*s && isspace((unsigned char)*s)) s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* Reads the whole file as lines; returns the line count (0 when the file is missing). */
static int read_lines(const char *file, char ***lines)
{
    char *path = unix_path(file), buf[4096];
    FILE *f = fopen(path, "r");
    int n = 0, cap = 16;
    free(path);
    *lines = malloc(cap * sizeof(char *));
    if (!f) return 0;
    while (fgets(buf, sizeof buf, f)) {
        buf[strcspn(buf, "\r\n")] = 0;
        if (n == cap) *lines = realloc(*lines, (cap *= 2) * sizeof(char *));
        (*lines)[n++] = strdup(buf);
    }
    fclose(f);
    return n;
}

static void free_lines(char **lines, int n)
{
    int i;
    for (i = 0; i < n; i++) free(lines[i]);
    free(lines);
}

/* -1 for a line that is no "[section]", else whether it is section name. */
static int section_is(const char *line, const char *name)
{
    char tmp[4096], *s, *e;
    strncpy(tmp, line, sizeof tmp - 1); tmp[sizeof tmp - 1] = 0;
    s = trim(tmp);
    if (*s != '[' || !(e = strchr(s, ']'))) return -1;
    *e = 0;
    return strcasecmp(trim(s + 1), name) == 0;
}

/* Splits "key=value" into trimmed parts in tmp; returns 0 for lines without '='. */
static int split_key(const char *line, char *tmp, size_t size, char **key, char **value)
{
    char *eq;
    strncpy(tmp, line, size - 1); tmp[size - 1] = 0;
    if (*trim(tmp) == ';' || !(eq = strchr(tmp, '='))) return 0;
    *eq = 0;
    *key = trim(tmp);
    *value = trim(eq + 1);
    return 1;
}

/* Copies a list of names, each ending in NUL, the list ending in a second NUL. */
static int append_name(char *out, unsigned int size, int pos, const char *name)
{
    size_t len = strlen(name);
    if (size < 2) return pos;
    if (pos + len + 2 > size) len = size - pos - 2 > 0 ? size - pos - 2 : 0;
    memcpy(out + pos, name, len);
    out[pos + len] = 0;
    out[pos + len + 1] = 0;
    return pos + (int)len + 1;
}

static int copy_value(const char *value, char *out, unsigned int size)
{
    size_t len = strlen(value);
    if (size == 0) return 0;
    if (len >= 2 && (value[0] == '"' || value[0] == '\'') && value[len - 1] == value[0]) {
        value++;
        len -= 2;
    }
    if (len > size - 1) len = size - 1;
    memcpy(out, value, len);
    out[len] = 0;
    return (int)len;
}

int GetPrivateProfileString(const char *app, const char *key, const char *def,
                            char *out, unsigned int size, const char *file)
{
    char **lines, tmp[4096], *k, *v, d[4096];
    int n = read_lines(file, &lines), i, in = 0, pos = 0, result = -1;

    for (i = 0; i < n; i++) {
        int sec = section_is(lines[i], app);
        if (sec >= 0) {
            in = sec;
            continue;
        }
        if (!in || !split_key(lines[i], tmp, sizeof tmp, &k, &v)) continue;
        if (key == NULL) {
            /* No key: the section's key names, each ending in NUL. */
            pos = append_name(out, size, pos, k);
        } else if (strcasecmp(k, key) == 0) {
            result = copy_value(v, out, size);
            break;
        }
    }
    free_lines(lines, n);
    if (key == NULL) {
        if (pos == 0 && size > 1) out[0] = out[1] = 0;
        return pos;
    }
    if (result >= 0) return result;
    strncpy(d, def ? def : "", sizeof d - 1); d[sizeof d - 1] = 0;
    return copy_value(trim(d), out, size);
}

int WritePrivateProfileStringA(const char *app, const char *key, const char *value, const char *file)
{
    char **lines, tmp[4096], *k, *v, *path;
    int n = read_lines(file, &lines), i, in = 0, found_sec = 0, done = 0;
    FILE *f;

    path = unix_path(file);
    f = fopen(path, "w");
    free(path);
    if (!f) { free_lines(lines, n); return 0; }
    for (i = 0; i < n; i++) {
        int sec = section_is(lines[i], app);
        if (sec >= 0) {
            /* The key goes at the end of its section when it is not there yet. */
            if (in && !done) { fprintf(f, "%s=%s\n", key, value); done = 1; }
            in = sec;
            if (in) found_sec = 1;
        } else if (in && !done && split_key(lines[i], tmp, sizeof tmp, &k, &v) && strcasecmp(k, key) == 0) {
            fprintf(f, "%s=%s\n", key, value);
            done = 1;
            continue;
        }
        fprintf(f, "%s\n", lines[i]);
    }
    if (!done) {
        if (!found_sec) fprintf(f, "[%s]\n", app);
        fprintf(f, "%s=%s\n", key, value);
    }
    fclose(f);
    free_lines(lines, n);
    return 1;
}
