/* Stand-in for the kernel32 functions Scan declares: a real INI file reader and writer
   (GetPrivateProfileStringA, WritePrivateProfileStringA) and GetTickCount. Section and key
   names match without regard to case, as on Windows; "\" in a path is read as "/". */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <time.h>

static void unix_path(const char *in, char *out, size_t size)
{
    size_t i;
    for (i = 0; in[i] && i + 1 < size; i++)
        out[i] = in[i] == '\\' ? '/' : in[i];
    out[i] = 0;
}

static char *trim(char *s)
{
    char *e;
    while (isspace((unsigned char)*s))
        s++;
    e = s + strlen(s);
    while (e > s && isspace((unsigned char)e[-1]))
        *--e = 0;
    return s;
}

/* Reads the whole file; NULL when it does not exist. */
static char *read_file(const char *path)
{
    FILE *f = fopen(path, "rb");
    long n;
    char *text;
    if (!f)
        return NULL;
    fseek(f, 0, SEEK_END);
    n = ftell(f);
    rewind(f);
    text = calloc(n + 1, 1);
    if (fread(text, 1, n, f) != (size_t)n)
        text[0] = 0;
    fclose(f);
    return text;
}

int GetPrivateProfileStringA(const char *app, const char *key, const char *def, char *ret, int size, const char *file)
{
    char path[4096], *text, *line, *save = NULL;
    const char *found = def ? def : "";
    int in_section = 0, n;
    unix_path(file, path, sizeof path);
    text = read_file(path);
    for (line = text ? strtok_r(text, "\n", &save) : NULL; line; line = strtok_r(NULL, "\n", &save)) {
        char *l = trim(line), *eq;
        if (*l == '[') {
            char *end = strchr(l, ']');
            if (end)
                *end = 0;
            in_section = strcasecmp(trim(l + 1), app) == 0;
        } else if (in_section && (eq = strchr(l, '=')) != NULL) {
            *eq = 0;
            if (strcasecmp(trim(l), key) == 0) {
                found = trim(eq + 1);
                break;
            }
        }
    }
    n = size > 0 ? (int)strlen(found) : 0;
    if (n > size - 1)
        n = size - 1;
    if (size > 0) {
        memcpy(ret, found, n);
        ret[n] = 0;
    }
    free(text);
    return n;
}

int WritePrivateProfileStringA(const char *app, const char *key, const char *value, const char *file)
{
    char path[4096], *text, *line, *save = NULL;
    int in_section = 0, section_seen = 0, done = 0;
    FILE *out;
    unix_path(file, path, sizeof path);
    text = read_file(path);
    out = fopen(path, "w");
    if (!out) {
        free(text);
        return 0;
    }
    for (line = text ? strtok_r(text, "\n", &save) : NULL; line; line = strtok_r(NULL, "\n", &save)) {
        char copy[4096], *l, *eq;
        snprintf(copy, sizeof copy, "%s", line);
        l = trim(copy);
        if (*l == '[') {
            char *end = strchr(l, ']');
            if (in_section && !done && key && value) {
                fprintf(out, "%s=%s\n", key, value);
                done = 1;
            }
            if (end)
                *end = 0;
            in_section = strcasecmp(trim(l + 1), app) == 0;
            section_seen |= in_section;
            if (in_section && !key)
                continue; /* the whole section is deleted */
        } else if (in_section) {
            if (!key)
                continue;
            if ((eq = strchr(l, '=')) != NULL) {
                *eq = 0;
                if (strcasecmp(trim(l), key) == 0) {
                    if (value && !done)
                        fprintf(out, "%s=%s\n", key, value);
                    done = 1;
                    continue;
                }
            }
        }
        fprintf(out, "%s\n", trim(line));
    }
    if (key && value && !done) {
        if (!section_seen || !in_section)
            fprintf(out, "[%s]\n", app);
        fprintf(out, "%s=%s\n", key, value);
    }
    fclose(out);
    free(text);
    return 1;
}

unsigned int GetTickCount(void)
{
    struct timespec t;
    clock_gettime(CLOCK_MONOTONIC, &t);
    return (unsigned int)(t.tv_sec * 1000 + t.tv_nsec / 1000000);
}
