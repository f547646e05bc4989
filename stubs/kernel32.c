/* Stand-in for the two kernel32 INI functions that 002_DorlaNor's modINI declares.
 * Mono hands the Declare's ByVal String parameters over as UTF-8 char*, the ...W names
 * included, and copies lpReturnedString back the same way. Windows paths arrive as they are:
 * a backslash is a slash here, so \\tsclient\c\x is /tsclient/c/x. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

static char *unix_path(const char *path)
{
    char *p = strdup(path), *c;
    for (c = p; *c; c++)
        if (*c == '\\') *c = '/';
    return p;
}

static char *trim(char *s)
{
    char *end = s + strlen(s);
    while (end > s && isspace((unsigned char)end[-1])) *--end = '\0';
    while (isspace((unsigned char)*s)) s++;
    return s;
}

/* Reads the whole file into lines; a missing file gives none. */
static char **read_lines(const char *path, int *count)
{
    char **lines = NULL, buf[4096];
    FILE *f = fopen(path, "r");
    *count = 0;
    if (!f) return NULL;
    while (fgets(buf, sizeof buf, f)) {
        buf[strcspn(buf, "\r\n")] = '\0';
        lines = realloc(lines, (*count + 1) * sizeof *lines);
        lines[(*count)++] = strdup(buf);
    }
    fclose(f);
    return lines;
}

static int is_section(const char *line, const char *section)
{
    char *copy = strdup(line), *t = trim(copy);
    size_t n = strlen(t);
    int match = n > 1 && t[0] == '[' && t[n - 1] == ']'
                && strlen(section) == n - 2 && strncasecmp(t + 1, section, n - 2) == 0;
    free(copy);
    return match;
}

/* Returns the value part of "key=value" when the key matches, else NULL; caller frees line copy. */
static char *key_value(const char *line, const char *key, char **copy)
{
    char *eq;
    *copy = strdup(line);
    eq = strchr(*copy, '=');
    if (eq) {
        *eq = '\0';
        if (strcasecmp(trim(*copy), key) == 0) return trim(eq + 1);
    }
    free(*copy);
    *copy = NULL;
    return NULL;
}

static void free_lines(char **lines, int count)
{
    while (count--) free(lines[count]);
    free(lines);
}

int GetPrivateProfileStringW(const char *section, const char *key, const char *def,
                             char *returned, int size, const char *file)
{
    int count, i, in_section = 0, chars = 0;
    char *path = unix_path(file), **lines = read_lines(path, &count), *copy = NULL;
    const char *value = def ? def : "";
    size_t n;
    for (i = 0; i < count; i++) {
        if (lines[i][strspn(lines[i], " \t")] == '[') { in_section = is_section(lines[i], section); continue; }
        if (in_section) {
            char *found = key_value(lines[i], key, &copy);
            if (found) { value = found; break; }
        }
    }
    n = strlen(value);
    if (size <= 0) n = 0;
    else if (n > (size_t)size - 1) {
        n = size - 1;
        while (n > 0 && ((unsigned char)value[n] & 0xC0) == 0x80) n--; /* whole characters only */
    }
    memcpy(returned, value, n);
    if (size > 0) returned[n] = '\0';
    for (i = 0; i < (int)n; i++)
        if (((unsigned char)value[i] & 0xC0) != 0x80) chars++;
    free(copy);
    free_lines(lines, count);
    free(path);
    return chars;
}

int WritePrivateProfileStringW(const char *section, const char *key, const char *value, const char *file)
{
    int count, i, in_section = 0, section_end = -1, key_line = -1;
    char *path = unix_path(file), **lines = read_lines(path, &count), *copy;
    FILE *f;
    for (i = 0; i < count; i++) {
        if (lines[i][strspn(lines[i], " \t")] == '[') { in_section = is_section(lines[i], section); if (in_section) section_end = i; continue; }
        if (in_section) {
            if (key_value(lines[i], key, &copy)) { key_line = i; free(copy); break; }
            if (*trim(lines[i]) == '\0') continue;
            section_end = i;
        }
    }
    f = fopen(path, "w");
    free(path);
    if (!f) { free_lines(lines, count); return 0; }
    for (i = 0; i < count; i++) {
        if (i == key_line) fprintf(f, "%s=%s\r\n", key, value);
        else fprintf(f, "%s\r\n", lines[i]);
        if (key_line < 0 && i == section_end) fprintf(f, "%s=%s\r\n", key, value);
    }
    if (section_end < 0) fprintf(f, "[%s]\r\n%s=%s\r\n", section, key, value);
    fclose(f);
    free_lines(lines, count);
    return 1;
}
