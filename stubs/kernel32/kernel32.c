/* Stand-in for Kernel32's profile functions (GetPrivateProfileStringA and
 * WritePrivateProfileStringA), which both programs call for their INI settings.
 * There is no Kernel32 here; each program's .exe.config maps kernel32.dll to this
 * library. Windows INI rules: sections and keys match without regard to case, a
 * missing file, section or key gives the default, a write creates the file, the
 * section or the key and keeps the rest of the file, backslashes in the file name
 * are read as '/'. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

static char *unix_path(const char *name)
{
    char *p = strdup(name ? name : "");
    for (char *c = p; *c; c++)
        if (*c == '\\') *c = '/';
    return p;
}

static char *read_all(const char *path, long *len)
{
    FILE *f = fopen(path, "rb");
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    *len = ftell(f);
    fseek(f, 0, SEEK_SET);
    char *buf = malloc(*len + 1);
    *len = (long)fread(buf, 1, *len, f);
    buf[*len] = 0;
    fclose(f);
    return buf;
}

/* Text of s[0..n) without leading and trailing blanks, compared with name. */
static int same_name(const char *s, size_t n, const char *name)
{
    while (n && isspace((unsigned char)*s)) s++, n--;
    while (n && isspace((unsigned char)s[n - 1])) n--;
    return strlen(name) == n && strncasecmp(s, name, n) == 0;
}

/* Finds key in section within buf. Sets *line and *line_end to the key's line, or, when the
 * key is missing, *sect_end to where a new key goes (-1 when the section is missing). Returns
 * the value's start and sets *val_len, or NULL. */
static const char *find_key(const char *buf, const char *section, const char *key,
                            long *line, long *line_end, long *sect_end, size_t *val_len)
{
    int in_section = 0;
    const char *p = buf;
    *sect_end = -1;
    *line = -1;
    while (*p) {
        const char *eol = strchr(p, '\n');
        size_t n = eol ? (size_t)(eol - p) : strlen(p);
        const char *next = eol ? eol + 1 : p + n;
        const char *s = p;
        size_t m = n;
        while (m && isspace((unsigned char)*s)) s++, m--;
        if (m && *s == '[') {
            const char *close = memchr(s, ']', m);
            in_section = close && same_name(s + 1, close - s - 1, section);
            if (in_section) *sect_end = next - buf;
        } else if (in_section) {
            const char *eq = memchr(s, '=', m);
            if (m) *sect_end = next - buf;
            if (eq && same_name(s, eq - s, key)) {
                const char *v = eq + 1, *end = p + n;
                while (v < end && isspace((unsigned char)*v)) v++;
                while (end > v && isspace((unsigned char)end[-1])) end--;
                *line = p - buf;
                *line_end = next - buf;
                *val_len = end - v;
                return v;
            }
        }
        p = next;
    }
    return NULL;
}

int GetPrivateProfileStringA(const char *app, const char *key, const char *def,
                             char *ret, int size, const char *file)
{
    if (!ret || size <= 0) return 0;
    char *path = unix_path(file);
    long len = 0, line, line_end, sect_end;
    size_t n = 0;
    char *buf = read_all(path, &len);
    const char *v = buf && app && key ? find_key(buf, app, key, &line, &line_end, &sect_end, &n) : NULL;
    if (!v) {
        v = def ? def : "";
        n = strlen(v);
    }
    if (n > (size_t)size - 1) n = size - 1;
    memcpy(ret, v, n);
    ret[n] = 0;
    free(buf);
    free(path);
    return (int)n;
}

int WritePrivateProfileStringA(const char *app, const char *key, const char *str, const char *file)
{
    if (!app || !key) return 0;
    char *path = unix_path(file);
    long len = 0, line = -1, line_end = 0, sect_end = -1;
    size_t n;
    char *buf = read_all(path, &len);
    if (!buf) buf = calloc(1, 1), len = 0;
    find_key(buf, app, key, &line, &line_end, &sect_end, &n);
    FILE *f = fopen(path, "wb");
    if (!f) {
        free(buf);
        free(path);
        return 0;
    }
    const char *value = str ? str : "";
    if (line >= 0) {
        fwrite(buf, 1, line, f);
        fprintf(f, "%s=%s\r\n", key, value);
        fputs(buf + line_end, f);
    } else if (sect_end >= 0) {
        fwrite(buf, 1, sect_end, f);
        if (sect_end > 0 && buf[sect_end - 1] != '\n') fputs("\r\n", f);
        fprintf(f, "%s=%s\r\n", key, value);
        fputs(buf + sect_end, f);
    } else {
        fputs(buf, f);
        if (len > 0 && buf[len - 1] != '\n') fputs("\r\n", f);
        fprintf(f, "[%s]\r\n%s=%s\r\n", app, key, value);
    }
    int ok = fclose(f) == 0;
    free(buf);
    free(path);
    return ok;
}
