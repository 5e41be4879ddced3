/*
 * Stand-in for the Windows kernel32 profile (INI file) functions that Misc.GetProfileString and
 * Misc.WriteProfileString call through NativeMethods: GetPrivateProfileStringA and
 * WritePrivateProfileStringA. They read and write real INI files: sections and keys match
 * without regard to case, a missing key gives the default, and the return values follow Windows.
 * Built by the build into bin/libkernel32.so, where Mono looks for the library "kernel32".
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>

#define MAX_LINE 4096

/* Windows paths from configurations are given with backslashes. */
static FILE *open_ini(const char *file, const char *mode)
{
    char path[MAX_LINE];
    size_t i;
    strncpy(path, file, sizeof(path) - 1);
    path[sizeof(path) - 1] = '\0';
    for (i = 0; path[i]; i++)
        if (path[i] == '\\')
            path[i] = '/';
    return fopen(path, mode);
}

/* Cuts leading and trailing blanks (and the line end) in place. */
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

/* Returns the section name if the line is "[name]", else NULL. */
static char *section_of(char *line)
{
    char *s = trim(line), *close;
    if (*s != '[' || (close = strchr(s, ']')) == NULL)
        return NULL;
    *close = '\0';
    return trim(s + 1);
}

/* Returns the value if the line is "key=value" with the given key, else NULL. */
static char *value_of(char *line, const char *key)
{
    char *eq = strchr(line, '=');
    if (eq == NULL)
        return NULL;
    *eq = '\0';
    if (strcasecmp(trim(line), key) != 0)
        return NULL;
    return trim(eq + 1);
}

static unsigned copy_out(char *buffer, unsigned size, const char *value)
{
    size_t len = strlen(value);
    if (size == 0)
        return 0;
    if (len > size - 1)
        len = size - 1;
    memcpy(buffer, value, len);
    buffer[len] = '\0';
    return (unsigned)len;
}

unsigned GetPrivateProfileStringA(const char *section, const char *key, const char *def,
                                  char *buffer, unsigned size, const char *file)
{
    char line[MAX_LINE], dflt[MAX_LINE], *name, *value;
    int in_section = 0;
    size_t len;
    FILE *f = open_ini(file, "r");

    while (f != NULL && fgets(line, sizeof(line), f) != NULL) {
        char copy[MAX_LINE];
        strcpy(copy, line);
        if ((name = section_of(copy)) != NULL) {
            in_section = strcasecmp(name, section) == 0;
        } else if (in_section && (value = value_of(line, key)) != NULL) {
            len = strlen(value);
            /* A value in matching quotes is given without them. */
            if (len >= 2 && (value[0] == '"' || value[0] == '\'') && value[len - 1] == value[0]) {
                value[len - 1] = '\0';
                value++;
            }
            fclose(f);
            return copy_out(buffer, size, value);
        }
    }
    if (f != NULL)
        fclose(f);
    /* The default loses its trailing blanks, as on Windows; NULL means "". */
    strncpy(dflt, def ? def : "", sizeof(dflt) - 1);
    dflt[sizeof(dflt) - 1] = '\0';
    len = strlen(dflt);
    while (len > 0 && dflt[len - 1] == ' ')
        dflt[--len] = '\0';
    return copy_out(buffer, size, dflt);
}

int WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                               const char *file)
{
    char line[MAX_LINE], copy[MAX_LINE], *name, *text = NULL;
    size_t used = 0, cap = 0, insert_at = 0, n;
    int in_section = 0, found_section = 0, replaced = 0;
    FILE *f = open_ini(file, "r");
    char entry[MAX_LINE];

    snprintf(entry, sizeof(entry), "%s=%s\r\n", key, value ? value : "");
    /* The file is rebuilt in memory: the key's line is replaced, or the key is added at the end
       of its section, or the section is added at the end of the file. */
    while (f != NULL && fgets(line, sizeof(line), f) != NULL) {
        const char *out = line;
        strcpy(copy, line);
        if ((name = section_of(copy)) != NULL) {
            in_section = strcasecmp(name, section) == 0;
            found_section |= in_section;
        } else if (in_section && !replaced && value_of(copy, key) != NULL) {
            out = entry;
            replaced = 1;
        }
        n = strlen(out);
        if (used + n + 1 > cap) {
            cap = (used + n + 1) * 2;
            text = realloc(text, cap);
        }
        memcpy(text + used, out, n);
        used += n;
        if (in_section && *trim(strcpy(copy, line)) != '\0')
            insert_at = used;
    }
    if (f != NULL)
        fclose(f);
    if (text == NULL)
        text = calloc(1, 1);
    text[used] = '\0';

    f = open_ini(file, "w");
    if (f == NULL) {
        free(text);
        return 0;
    }
    if (replaced) {
        fputs(text, f);
    } else if (found_section) {
        fwrite(text, 1, insert_at, f);
        if (insert_at > 0 && text[insert_at - 1] != '\n')
            fputs("\r\n", f);
        fputs(entry, f);
        fputs(text + insert_at, f);
    } else {
        fputs(text, f);
        if (used > 0 && text[used - 1] != '\n')
            fputs("\r\n", f);
        fprintf(f, "[%s]\r\n%s", section, entry);
    }
    free(text);
    return fclose(f) == 0;
}
