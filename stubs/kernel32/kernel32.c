/* Stand-in for the two calls of the Windows profile API (kernel32) that src/INI.vb declares,
   GetPrivateProfileStringA and WritePrivateProfileStringA, working on a plain ini file.
   Built as libkernel32.so, where Mono's P/Invoke looks for Lib "kernel32" on Linux. Strings
   arrive as UTF-8; the file name arrives as Windows writes it, "<folder>\install.ini". */
#include <ctype.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

enum { OTHER, SECTION, ENTRY };

typedef struct {
    int kind;
    const char *name, *name_end, *value, *value_end;
} ini_line;

/* A backslash in a Windows path separates folders. */
static char *unix_path(const char *file)
{
    char *path = strdup(file), *p;
    for (p = path; *p; p++)
        if (*p == '\\') *p = '/';
    return path;
}

/* The whole file, or NULL where it is missing. */
static char *read_file(const char *file)
{
    char *path = unix_path(file), *text;
    FILE *f = fopen(path, "rb");
    long size;
    free(path);
    if (!f) return NULL;
    fseek(f, 0, SEEK_END);
    size = ftell(f);
    rewind(f);
    text = malloc(size + 1);
    text[fread(text, 1, size, f)] = 0;
    fclose(f);
    return text;
}

static void trim(const char **start, const char **end)
{
    while (*start < *end && isspace((unsigned char)**start)) (*start)++;
    while (*end > *start && isspace((unsigned char)(*end)[-1])) (*end)--;
}

static int same_name(const char *start, const char *end, const char *name)
{
    size_t length = strlen(name);
    return (size_t)(end - start) == length && strncasecmp(start, name, length) == 0;
}

/* One line, [start, end): a "[section]" line, a "key=value" line or anything else. */
static ini_line parse_line(const char *start, const char *end)
{
    ini_line line = { OTHER, NULL, NULL, NULL, NULL };
    const char *equals;
    trim(&start, &end);
    if (start < end && *start == '[' && end[-1] == ']') {
        line.kind = SECTION;
        line.name = start + 1;
        line.name_end = end - 1;
        trim(&line.name, &line.name_end);
    } else if ((equals = memchr(start, '=', end - start)) != NULL) {
        line.kind = ENTRY;
        line.name = start;
        line.name_end = equals;
        line.value = equals + 1;
        line.value_end = end;
        trim(&line.name, &line.name_end);
        trim(&line.value, &line.value_end);
    }
    return line;
}

static const char *line_end(const char *start)
{
    const char *end = strchr(start, '\n');
    return end ? end + 1 : start + strlen(start);
}

/* Copies the key's value, or the default, into buffer, cut to size - 1 bytes on a character
   boundary, and returns the number of characters copied. */
int GetPrivateProfileStringA(const char *section, const char *key, const char *default_value,
                             char *buffer, int size, const char *file)
{
    char *text = read_file(file);
    const char *value = default_value ? default_value : "", *value_end, *start, *end, *p;
    int in_section = 0, characters = 0;
    value_end = value + strlen(value);
    for (start = text; text && *start; start = end) {
        end = line_end(start);
        ini_line line = parse_line(start, end);
        if (line.kind == SECTION)
            in_section = same_name(line.name, line.name_end, section);
        else if (line.kind == ENTRY && in_section && same_name(line.name, line.name_end, key)) {
            value = line.value;
            value_end = line.value_end;
            break;
        }
    }
    if (value_end - value > size - 1) {
        value_end = value + size - 1;
        /* UTF-8 continuation bytes are 10xxxxxx: never cut before one. */
        while (value_end > value && ((unsigned char)*value_end & 0xC0) == 0x80) value_end--;
    }
    memcpy(buffer, value, value_end - value);
    buffer[value_end - value] = 0;
    for (p = value; p < value_end; p++)
        if (((unsigned char)*p & 0xC0) != 0x80) characters++;
    free(text);
    return characters;
}

/* Sets key=value in the section, adding the file, the section or the key where missing.
   A NULL value deletes the key; a NULL key deletes the whole section with its keys. */
int WritePrivateProfileStringA(const char *section, const char *key, const char *value,
                               const char *file)
{
    char *text = read_file(file), *path = unix_path(file);
    const char *start, *end;
    int in_section = 0, section_found = 0, written = 0;
    FILE *out;
    if (!text) text = calloc(1, 1);
    out = fopen(path, "wb");
    free(path);
    if (!out) {
        free(text);
        return 0;
    }
    for (start = text; *start; start = end) {
        end = line_end(start);
        ini_line line = parse_line(start, end);
        if (line.kind == SECTION) {
            if (in_section && key && value && !written) {
                fprintf(out, "%s=%s\n", key, value);
                written = 1;
            }
            in_section = same_name(line.name, line.name_end, section);
            section_found |= in_section;
        }
        if (in_section && (!key || (line.kind == ENTRY && same_name(line.name, line.name_end, key)))) {
            if (key && value && !written) {
                fprintf(out, "%s=%s\n", key, value);
                written = 1;
            }
            continue;
        }
        fwrite(start, 1, end - start, out);
    }
    if (key && value && !written) {
        if (*text && text[strlen(text) - 1] != '\n') fputc('\n', out);
        if (!section_found) fprintf(out, "[%s]\n", section);
        fprintf(out, "%s=%s\n", key, value);
    }
    free(text);
    return fclose(out) == 0;
}
