/* Stand-in for the KERNEL32 private-profile (INI file) functions the program declares in IniFileHandler:
 * GetPrivateProfileStringA and WritePrivateProfileStringA. The file is named by a Windows path (backslashes
 * become slashes). Sections and keys match without case; writing keeps every other line of the file. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

static void unix_path(const char *in, char *out, size_t n)
{
    size_t i;
    for (i = 0; in[i] && i + 1 < n; i++)
        out[i] = in[i] == '\\' ? '/' : in[i];
    out[i] = 0;
}

/* The whole file, NUL-terminated, or NULL when it cannot be read. */
static char *load(const char *file, size_t *len)
{
    char path[4096];
    unix_path(file, path, sizeof path);
    FILE *f = fopen(path, "rb");
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    long n = ftell(f);
    fseek(f, 0, SEEK_SET);
    char *txt = malloc(n + 1);
    *len = fread(txt, 1, n, f);
    txt[*len] = 0;
    fclose(f);
    return txt;
}

static char *trim(char *s)
{
    while (isspace((unsigned char)*s)) s++;
    char *e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1])) *--e = 0;
    return s;
}

/* Walks the lines of txt. In section app it finds the line of key (start and end offsets) and the end of the
 * section's last non-blank line. Returns 1 when the key was found; *has_sec tells whether the section exists.
 * With val non-NULL the key's value (trimmed) is copied there. */
static int find_key(const char *txt, size_t len, const char *app, const char *key,
                    size_t *line_start, size_t *line_end, size_t *sec_end, int *has_sec, char **val)
{
    int in_sec = 0;
    size_t pos = 0;
    *has_sec = 0;
    while (pos < len) {
        size_t e = pos;
        while (e < len && txt[e] != '\n') e++;
        size_t next = e < len ? e + 1 : e;
        char *line = strndup(txt + pos, e - pos);
        char *t = trim(line);
        if (*t == '[') {
            if (in_sec) { free(line); break; }
            char *r = strchr(t, ']');
            if (r) *r = 0;
            in_sec = strcasecmp(trim(t + 1), app) == 0;
            if (in_sec) { *has_sec = 1; *sec_end = next; }
        } else if (in_sec && *t && *t != ';') {
            char *eq = strchr(t, '=');
            *sec_end = next;
            if (eq) {
                *eq = 0;
                if (strcasecmp(trim(t), key) == 0) {
                    *line_start = pos;
                    *line_end = next;
                    if (val) *val = strdup(trim(eq + 1));
                    free(line);
                    return 1;
                }
            }
        }
        free(line);
        pos = next;
    }
    return 0;
}

int GetPrivateProfileStringA(const char *app, const char *key, const char *def, char *buf, int size,
                             const char *file)
{
    size_t len = 0, ls, le, se;
    int has_sec;
    char *val = NULL;
    char *txt = load(file, &len);
    if (size <= 0) return 0;
    if (txt && app && key) find_key(txt, len, app, key, &ls, &le, &se, &has_sec, &val);
    const char *src = val ? val : (def ? def : "");
    size_t n = strlen(src);
    if (n > (size_t)size - 1) n = size - 1;
    memcpy(buf, src, n);
    buf[n] = 0;
    free(val);
    free(txt);
    return (int)n;
}

int WritePrivateProfileStringA(const char *app, const char *key, const char *str, const char *file)
{
    char path[4096];
    size_t len = 0, ls = 0, le = 0, se = 0;
    int has_sec;
    if (!app || !key || !str) return 0;
    char *txt = load(file, &len);
    if (!txt) txt = strdup("");
    const char *nl = strstr(txt, "\r\n") ? "\r\n" : "\n";
    int found = find_key(txt, len, app, key, &ls, &le, &se, &has_sec, NULL);
    unix_path(file, path, sizeof path);
    FILE *f = fopen(path, "wb");
    if (!f) { free(txt); return 0; }
    if (found) {
        fwrite(txt, 1, ls, f);
        fprintf(f, "%s=%s%s", key, str, nl);
        fwrite(txt + le, 1, len - le, f);
    } else if (has_sec) {
        fwrite(txt, 1, se, f);
        if (se > 0 && txt[se - 1] != '\n') fputs(nl, f);
        fprintf(f, "%s=%s%s", key, str, nl);
        fwrite(txt + se, 1, len - se, f);
    } else {
        fwrite(txt, 1, len, f);
        if (len > 0 && txt[len - 1] != '\n') fputs(nl, f);
        fprintf(f, "[%s]%s%s=%s%s", app, nl, key, str, nl);
    }
    free(txt);
    return fclose(f) == 0;
}
