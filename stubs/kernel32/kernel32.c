/* Stand-in for the two INI-file calls of Windows' kernel32 that frmMain declares,
   GetPrivateProfileStringA and WritePrivateProfileStringA, built as libkernel32.so for Mono:
   not Windows' own code. Sections and keys match without regard to case, and values lose the
   blanks around them. */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

/* Trims the blanks around s in place and returns its start. */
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

/* Reads the line at text into line, trimmed; tells whether it is a section header (1, with its
   name in *name) or a key (2, with its name in *name and its value in *value). */
static int parse(const char *text, size_t len, char *line, char **name, char **value)
{
    char *t, *mark;

    if (len >= 4096)
        len = 4095;
    memcpy(line, text, len);
    line[len] = '\0';
    t = trim(line);
    if (*t == '[' && (mark = strchr(t, ']')) != NULL) {
        *mark = '\0';
        *name = trim(t + 1);
        return 1;
    }
    if ((mark = strchr(t, '=')) != NULL) {
        *mark = '\0';
        *name = trim(t);
        *value = trim(mark + 1);
        return 2;
    }
    return 0;
}

/* The file's whole text, or an empty one where there is no file. */
static char *read_all(const char *file, size_t *len)
{
    FILE *f = fopen(file, "rb");
    char *text;

    *len = 0;
    if (f == NULL)
        return calloc(1, 1);
    fseek(f, 0, SEEK_END);
    *len = (size_t)ftell(f);
    rewind(f);
    text = malloc(*len + 1);
    *len = fread(text, 1, *len, f);
    text[*len] = '\0';
    fclose(f);
    return text;
}

/* Copies the key's value, or the default where the file, section or key is missing: at most
   nSize - 1 characters, then a null. Returns the count copied. */
int GetPrivateProfileStringA(const char *app, const char *key, const char *def, char *out,
                             unsigned int nSize, const char *file)
{
    size_t len, n;
    char *text = read_all(file, &len), *p, *name, *value, line[4096];
    const char *found = def ? def : "";
    int in_section = 0, kind;

    for (p = text; *p; p += n + (p[n] == '\n')) {
        n = strcspn(p, "\n");
        kind = parse(p, n, line, &name, &value);
        if (kind == 1)
            in_section = strcasecmp(name, app) == 0;
        else if (kind == 2 && in_section && strcasecmp(name, key) == 0) {
            found = value;
            break;
        }
    }
    n = 0;
    if (nSize > 0) {
        n = strlen(found);
        if (n > nSize - 1)
            n = nSize - 1;
        memcpy(out, found, n);
        out[n] = '\0';
    }
    free(text);
    return (int)n;
}

/* Sets the key to value: replaces its line, or adds it at the end of its section, or adds the
   section at the end of the file, which is made where there is none. The rest stays. */
long WritePrivateProfileStringA(const char *app, const char *key, const char *value,
                                const char *file)
{
    size_t len, n, end, cut = 0, resume = 0;
    char *text = read_all(file, &len), *p, *name, *val, line[4096];
    int in_section = 0, section_seen = 0, kind;
    FILE *f;

    for (p = text; *p; p += n + (p[n] == '\n')) {
        n = strcspn(p, "\n");
        end = (size_t)(p - text) + n + (p[n] == '\n');
        kind = parse(p, n, line, &name, &val);
        if (kind == 1) {
            in_section = strcasecmp(name, app) == 0;
            section_seen |= in_section;
        }
        if (in_section && kind == 2 && strcasecmp(name, key) == 0) {
            cut = (size_t)(p - text);
            resume = end;
            break;
        }
        if (in_section && kind != 0)
            cut = resume = end;
    }
    f = fopen(file, "wb");
    if (f == NULL) {
        free(text);
        return 0;
    }
    if (!section_seen) {
        fputs(text, f);
        if (len > 0 && text[len - 1] != '\n')
            fputc('\n', f);
        fprintf(f, "[%s]\n%s=%s\n", app, key, value);
    } else {
        fwrite(text, 1, cut, f);
        if (cut > 0 && text[cut - 1] != '\n')
            fputc('\n', f);
        fprintf(f, "%s=%s\n", key, value);
        fputs(text + resume, f);
    }
    fclose(f);
    free(text);
    return 1;
}
