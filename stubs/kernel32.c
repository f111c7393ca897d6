/* Stand-in for kernel32's GetPrivateProfileStringA and WritePrivateProfileString, which only
   Windows has. It reads and writes real INI files as Windows does: sections and keys match
   without regard to case, a missing file or key gives the default, and writing adds or replaces
   a key and keeps the rest of the file. File names arrive with backslashes: they become '/'. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

typedef struct {
    const char *key_line, *key_end;     /* the key's whole line, its newline included */
    const char *value, *value_end;      /* the key's value, trimmed */
    const char *section_end;            /* after the section's last line that isn't blank */
} found_t;

static char *unix_path(const char *name)
{
    char *path = strdup(name), *c;
    for (c = path; *c; c++)
        if (*c == '\\')
            *c = '/';
    return path;
}

/* The whole file as a string; an empty one when it can't be read. */
static char *read_file(const char *name)
{
    char *path = unix_path(name), *text;
    FILE *f = fopen(path, "rb");
    long size = 0;
    free(path);
    if (f && fseek(f, 0, SEEK_END) == 0 && (size = ftell(f)) > 0)
        rewind(f);
    else
        size = 0;
    text = calloc(size + 1, 1);
    if (f) {
        size = (long)fread(text, 1, size, f);
        text[size] = 0;
        fclose(f);
    }
    return text;
}

static int same(const char *start, const char *end, const char *name)
{
    size_t n = (size_t)(end - start);
    return n == strlen(name) && strncasecmp(start, name, n) == 0;
}

static void trim(const char **s, const char **e)
{
    while (*s < *e && isspace((unsigned char)**s))
        (*s)++;
    while (*e > *s && isspace((unsigned char)(*e)[-1]))
        (*e)--;
}

static void find(const char *text, const char *section, const char *key, found_t *f)
{
    const char *line, *next;
    int in = 0;
    memset(f, 0, sizeof *f);
    for (line = text; *line; line = next) {
        const char *s = line, *e = strchr(line, '\n'), *eq, *k;
        next = e ? e + 1 : line + strlen(line);
        if (!e)
            e = next;
        trim(&s, &e);
        if (s == e || *s == ';')
            continue;
        if (*s == '[') {
            const char *name = s + 1, *close = memchr(s, ']', e - s);
            if (close)
                trim(&name, &close);
            in = close && same(name, close, section);
            if (in)
                f->section_end = next;
            continue;
        }
        if (!in)
            continue;
        f->section_end = next;
        eq = memchr(s, '=', e - s);
        if (!eq)
            continue;
        k = eq;
        trim(&s, &k);
        if (same(s, k, key)) {
            f->key_line = line;
            f->key_end = next;
            f->value = eq + 1;
            f->value_end = e;
            trim(&f->value, &f->value_end);
            return;
        }
    }
}

int GetPrivateProfileStringA(const char *section, const char *key, const char *deflt,
                             char *buffer, int size, const char *file)
{
    char *text = read_file(file);
    found_t f;
    const char *value = deflt ? deflt : "";
    size_t n;
    find(text, section, key, &f);
    n = f.key_line ? (size_t)(f.value_end - f.value) : strlen(value);
    if (f.key_line)
        value = f.value;
    if (size <= 0)
        n = 0;
    else if (n > (size_t)size - 1)
        n = (size_t)size - 1;
    if (size > 0) {
        memcpy(buffer, value, n);
        buffer[n] = 0;
    }
    free(text);
    return (int)n;
}

int WritePrivateProfileString(const char *section, const char *key, const char *value,
                              const char *file)
{
    char *text = read_file(file), *path = unix_path(file);
    /* New lines take the file's own line ending: CRLF, as on Windows, unless it uses LF alone. */
    const char *eol = strchr(text, '\n') && !strstr(text, "\r\n") ? "\n" : "\r\n";
    const char *cut, *rest, *head = "";
    char *line;
    FILE *out;
    found_t f;
    size_t length = strlen(key) + strlen(value) + strlen(section) + 8;
    int ok;
    find(text, section, key, &f);
    line = malloc(length);
    if (f.key_line) {
        cut = f.key_line;
        rest = f.key_end;
        snprintf(line, length, "%s=%s", key, value);
    } else if (f.section_end) {
        cut = rest = f.section_end;
        snprintf(line, length, "%s=%s", key, value);
    } else {
        cut = rest = text + strlen(text);
        snprintf(line, length, "[%s]%s%s=%s", section, eol, key, value);
    }
    if (cut > text && cut[-1] != '\n')
        head = eol;
    out = fopen(path, "wb");
    ok = out != NULL;
    if (out) {
        fwrite(text, 1, (size_t)(cut - text), out);
        fprintf(out, "%s%s%s", head, line, eol);
        fputs(rest, out);
        ok = fclose(out) == 0;
    }
    free(line);
    free(path);
    free(text);
    return ok;
}
