/* Shared by the native stand-ins, for the strings that come from Visual Basic. unixPath gives a
   copy of a path (to be freed) with Windows backslashes turned into slashes; openFile and readFile
   open and read the file at such a path.

   A Visual Basic Declare passes each String by reference, and Mono copies it back after the call
   by reading as many bytes of the UTF-8 buffer as the string has UTF-16 characters; where that
   cuts a character in two, Mono throws. keepWhole makes those bytes whole characters (the cut
   character and what follows it, up to that length, become blanks), so only the copy that the
   caller passed changes. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

static char *unixPath(const char *path)
{
    char *copy = strdup(path), *p;
    for (p = copy; *p; p++)
        if (*p == '\\')
            *p = '/';
    return copy;
}

static FILE *openFile(const char *path, const char *mode)
{
    char *name = unixPath(path);
    FILE *f = fopen(name, mode);
    free(name);
    return f;
}

/* The whole file, in a buffer (to be freed) that ends with a 0 byte, and its size; NULL where it
   can't be read. */
static char *readFile(const char *path, long *size)
{
    FILE *f = openFile(path, "rb");
    char *data;
    if (!f)
        return NULL;
    fseek(f, 0, SEEK_END);
    *size = ftell(f);
    rewind(f);
    data = calloc(*size + 1, 1);
    if (fread(data, 1, *size, f) != (size_t)*size) {
        free(data);
        data = NULL;
    }
    fclose(f);
    return data;
}

static void keepWhole(const char *text)
{
    unsigned char *s = (unsigned char *)text;
    size_t length = strlen(text), units = 0, i, whole = 0;
    for (i = 0; i < length; i++)
        if ((s[i] & 0xC0) != 0x80)
            units += s[i] >= 0xF0 ? 2 : 1;
    for (i = 0; i < units && i < length; i++)
        if ((s[i] & 0xC0) != 0x80) {
            size_t size = s[i] >= 0xF0 ? 4 : s[i] >= 0xE0 ? 3 : s[i] >= 0xC0 ? 2 : 1;
            if (i + size <= units)
                whole = i + size;
        }
    for (i = whole; i < units && i < length; i++)
        s[i] = ' ';
}
