/* Stand-in for kernel32's GetPrivateProfileString and WritePrivateProfileString, which are
   Windows': reads and writes key=value lines under [section] in an ini file. Section and key names
   match without regard to case, and a section's name ends at the last "]" of its line; every other
   line of the file stays as it is, with the file's line ends. Paths may come with Windows
   backslashes. GetShortPathName answers as on a file system without short names. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <ctype.h>
#include "vbstring.h"

#define MAX_LINES 100000

/* Splits the text into lines, each without its line end. */
static int splitLines(char *text, char **lines)
{
    int count = 0;
    char *p = text;
    while (*p && count < MAX_LINES) {
        char *end = strchr(p, '\n');
        lines[count++] = p;
        if (!end)
            break;
        if (end > p && end[-1] == '\r')
            end[-1] = 0;
        *end = 0;
        p = end + 1;
    }
    return count;
}

/* Compares a name with the text from start to end, without regard to case or outer blanks. */
static int sameName(const char *start, const char *end, const char *name)
{
    while (start < end && isspace((unsigned char)*start))
        start++;
    while (end > start && isspace((unsigned char)end[-1]))
        end--;
    return (size_t)(end - start) == strlen(name) && strncasecmp(start, name, end - start) == 0;
}

static int isSection(const char *line, const char *section)
{
    const char *close = strrchr(line, ']');
    while (isspace((unsigned char)*line))
        line++;
    return *line == '[' && close && (!section || sameName(line + 1, close, section));
}

/* Returns the value of the key when the line is key=value, or NULL. */
static const char *valueOf(const char *line, const char *key)
{
    const char *eq = strchr(line, '=');
    return eq && sameName(line, eq, key) ? eq + 1 : NULL;
}

/* Finds the line of the key in [section], and where the section ends (or -1). */
static int findKey(char **lines, int count, const char *section, const char *key, int *sectionEnd)
{
    int i, in = 0;
    *sectionEnd = -1;
    for (i = 0; i < count; i++) {
        if (isSection(lines[i], NULL)) {
            if (in)
                break;
            in = isSection(lines[i], section);
        } else if (in && valueOf(lines[i], key)) {
            return i;
        }
        if (in)
            *sectionEnd = i + 1;
    }
    return -1;
}

unsigned int GetPrivateProfileString(const char *section, const char *key, const char *def,
                                     char *buffer, unsigned int size, const char *fileName)
{
    long length;
    char *text = readFile(fileName, &length);
    char **lines = calloc(MAX_LINES, sizeof *lines);
    const char *value = def ? def : "";
    unsigned int n;
    int end, at = -1;
    if (text)
        at = findKey(lines, splitLines(text, lines), section, key, &end);
    if (at >= 0)
        value = valueOf(lines[at], key);
    while (*value == ' ' || *value == '\t')
        value++;
    n = strlen(value);
    if (size == 0)
        n = 0;
    else if (n >= size)
        n = size - 1;
    while (n > 0 && ((unsigned char)value[n] & 0xC0) == 0x80)
        n--;
    if (size > 0) {
        memcpy(buffer, value, n);
        buffer[n] = 0;
    }
    free(lines);
    free(text);
    keepWhole(section);
    keepWhole(key);
    keepWhole(def);
    keepWhole(fileName);
    return n;
}

int WritePrivateProfileString(const char *section, const char *key, const char *value,
                              const char *fileName)
{
    long length;
    char *text = readFile(fileName, &length);
    char **lines = calloc(MAX_LINES, sizeof *lines);
    const char *newline = !text || strstr(text, "\r\n") ? "\r\n" : "\n";
    int count = text ? splitLines(text, lines) : 0, end, i, at;
    FILE *f;
    at = findKey(lines, count, section, key, &end);
    f = openFile(fileName, "wb");
    if (f) {
        for (i = 0; i < count; i++) {
            if (i == at)
                fprintf(f, "%s=%s%s", key, value, newline);
            else
                fprintf(f, "%s%s", lines[i], newline);
            if (at < 0 && i + 1 == end)
                fprintf(f, "%s=%s%s", key, value, newline);
        }
        if (end < 0)
            fprintf(f, "[%s]%s%s=%s%s", section, newline, key, value, newline);
    }
    free(lines);
    free(text);
    keepWhole(section);
    keepWhole(key);
    keepWhole(value);
    keepWhole(fileName);
    return f && fclose(f) == 0;
}

/* This file system keeps no short (8.3) names: no name is given, and 0 is returned. */
unsigned int GetShortPathName(const char *path, char *shortPath, unsigned int size)
{
    keepWhole(path);
    return 0;
}
