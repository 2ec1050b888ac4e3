/*
 * Stand-in for the two Windows INI calls that Form1 declares from "kernel32"
 * (GetPrivateProfileStringA, WritePrivateProfileStringA). Mono loads it as
 * libkernel32.so from LD_LIBRARY_PATH. Only the forms Form1 calls are served:
 * section, key and value are always given. Paths may use backslashes.
 */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

static char *unix_path(const char *name)
{
    char *p = strdup(name), *c;
    for (c = p; *c; c++)
        if (*c == '\\')
            *c = '/';
    return p;
}

/* Reads the whole file; NULL when it cannot be read. */
static char *read_file(const char *path, size_t *len)
{
    FILE *f = fopen(path, "rb");
    char *buf;
    long n;
    if (!f)
        return NULL;
    fseek(f, 0, SEEK_END);
    n = ftell(f);
    fseek(f, 0, SEEK_SET);
    buf = malloc(n + 1);
    *len = fread(buf, 1, n, f);
    buf[*len] = 0;
    fclose(f);
    return buf;
}

/* Copies s[0..n) without surrounding blanks into out (size outsz). */
static void trimmed(const char *s, size_t n, char *out, size_t outsz)
{
    while (n && isspace((unsigned char)*s)) s++, n--;
    while (n && isspace((unsigned char)s[n - 1])) n--;
    if (n >= outsz) n = outsz - 1;
    memcpy(out, s, n);
    out[n] = 0;
}

/* Line kinds: a "[section]" header gives its name, a "key=value" line its key. */
static int section_name(const char *line, size_t n, char *out, size_t outsz)
{
    const char *end;
    trimmed(line, n, out, outsz);
    if (out[0] != '[' || !(end = strchr(out, ']')))
        return 0;
    memmove(out, out + 1, end - out - 1);
    out[end - out - 1] = 0;
    return 1;
}

static const char *key_value(const char *line, size_t n, char *key, size_t keysz)
{
    const char *eq = memchr(line, '=', n);
    if (!eq)
        return NULL;
    trimmed(line, eq - line, key, keysz);
    return eq + 1;
}

/*
 * Finds the key in the section. On return *sec_end is the offset just past the
 * section's last key line (-1 when the section is missing); when the key is
 * found, *line_start and *line_end span its line and its value is copied out.
 */
static int find_key(const char *text, const char *section, const char *key, long *sec_end,
                    long *line_start, long *line_end, char *value, size_t valuesz)
{
    const char *p = text, *nl, *v;
    char name[512];
    int in_section = 0;
    *sec_end = -1;
    while (*p) {
        size_t n;
        nl = strchr(p, '\n');
        n = nl ? (size_t)(nl - p) : strlen(p);
        if (section_name(p, n, name, sizeof name)) {
            in_section = strcasecmp(name, section) == 0;
            if (in_section && *sec_end < 0)
                *sec_end = (nl ? nl + 1 : p + n) - text;
        } else if (in_section && (v = key_value(p, n, name, sizeof name))) {
            *sec_end = (nl ? nl + 1 : p + n) - text;
            if (strcasecmp(name, key) == 0) {
                *line_start = p - text;
                *line_end = *sec_end;
                trimmed(v, p + n - v, value, valuesz);
                return 1;
            }
        }
        p += n + (nl ? 1 : 0);
    }
    return 0;
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                             char *ret, int size, const char *file)
{
    char *path = unix_path(file), *text, value[4096];
    size_t len, n;
    long sec_end, start, end;
    const char *src = def ? def : "";
    text = read_file(path, &len);
    if (text && find_key(text, section, key, &sec_end, &start, &end, value, sizeof value))
        src = value;
    n = strlen(src);
    if (size <= 0)
        n = 0;
    else {
        if (n > (size_t)size - 1)
            n = size - 1;
        memcpy(ret, src, n);
        ret[n] = 0;
    }
    free(text);
    free(path);
    return (int)n;
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                               const char *file)
{
    char *path = unix_path(file), *text, old[4096];
    size_t len = 0;
    long sec_end, start, end;
    FILE *f;
    int ok;
    text = read_file(path, &len);
    if (!text)
        text = calloc(1, 1);
    f = fopen(path, "wb");
    if (!f) {
        free(text);
        free(path);
        return 0;
    }
    if (find_key(text, section, key, &sec_end, &start, &end, old, sizeof old)) {
        fwrite(text, 1, start, f);
        fprintf(f, "%s=%s\r\n", key, value);
        fputs(text + end, f);
    } else if (sec_end >= 0) {
        fwrite(text, 1, sec_end, f);
        if (sec_end > 0 && text[sec_end - 1] != '\n')
            fputs("\r\n", f);
        fprintf(f, "%s=%s\r\n", key, value);
        fputs(text + sec_end, f);
    } else {
        fputs(text, f);
        if (len && text[len - 1] != '\n')
            fputs("\r\n", f);
        fprintf(f, "[%s]\r\n%s=%s\r\n", section, key, value);
    }
    ok = fclose(f) == 0;
    free(text);
    free(path);
    return ok;
}
