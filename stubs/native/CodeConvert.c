/* Stand-in for CodeConvert.dll, a Windows library that can't be had here: the functions that the
   program calls, converting text files between the system's ANSI code page (UTF-8 here, as
   Encoding.Default is under Mono) and UTF-16. Paths may come with Windows backslashes. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include "vbstring.h"

/* 0: unreadable, 1: ASCII (7-bit bytes only), 2: ANSI, 3: UTF-16 little-endian, 4: UTF-16
   big-endian. Under Mono the system's ANSI writer (Encoding.Default) puts UTF-8's mark before
   every file it writes, so here that mark can't tell a Unicode file from an ANSI one: a UTF-8 file
   is ANSI with or without it, as every file that the program writes as ANSI is on Windows, and 5
   and 6 (UTF-8 with a mark) are never given. */
static int marked(const unsigned char *d, long n)
{
    return n >= 3 && d[0] == 0xEF && d[1] == 0xBB && d[2] == 0xBF;
}

static int encodingOf(const unsigned char *d, long n)
{
    if (n >= 2 && d[0] == 0xFF && d[1] == 0xFE)
        return 3;
    if (n >= 2 && d[0] == 0xFE && d[1] == 0xFF)
        return 4;
    while (n > 0 && d[n - 1] < 0x80)
        n--;
    return n ? 2 : 1;
}

int GetEncodingType2(const char *fileName)
{
    long n;
    unsigned char *d = (unsigned char *)readFile(fileName, &n);
    int type = d ? encodingOf(d, n) : 0;
    free(d);
    keepWhole(fileName);
    return type;
}

/* Files here are opened without Windows' sharing modes, so the flag has nothing to choose. */
void ShareExclusive(int flag)
{
    (void)flag;
}

/* Decodes the text into code points; returns their number. */
static long decode(const unsigned char *d, long n, int type, unsigned int *out)
{
    long i = 0, count = 0;
    if (type == 3 || type == 4) {
        for (i = 2; i + 1 < n; i += 2) {
            unsigned int u = type == 3 ? d[i] | d[i + 1] << 8 : d[i] << 8 | d[i + 1];
            if (u >= 0xD800 && u < 0xDC00 && i + 3 < n) {
                unsigned int low = type == 3 ? d[i + 2] | d[i + 3] << 8 : d[i + 2] << 8 | d[i + 3];
                u = 0x10000 + ((u - 0xD800) << 10) + (low - 0xDC00);
                i += 2;
            }
            out[count++] = u;
        }
        return count;
    }
    if (marked(d, n))
        i = 3;
    while (i < n) {
        unsigned int c = d[i++];
        int more = c >= 0xF0 ? 3 : c >= 0xE0 ? 2 : c >= 0xC0 ? 1 : 0;
        c &= more == 3 ? 0x07 : more == 2 ? 0x0F : more == 1 ? 0x1F : 0x7F;
        while (more-- > 0 && i < n)
            c = c << 6 | (d[i++] & 0x3F);
        out[count++] = c;
    }
    return count;
}

static int writeText(const char *path, const unsigned int *text, long count, int utf16)
{
    FILE *f = openFile(path, "wb");
    long i;
    if (!f)
        return 0;
    if (utf16)
        fputs("\xFF\xFE", f);
    for (i = 0; i < count; i++) {
        unsigned int c = text[i];
        if (utf16) {
            if (c >= 0x10000) {
                c -= 0x10000;
                fputc((0xD800 + (c >> 10)) & 0xFF, f);
                fputc((0xD800 + (c >> 10)) >> 8, f);
                c = 0xDC00 + (c & 0x3FF);
            }
            fputc(c & 0xFF, f);
            fputc(c >> 8, f);
        } else if (c < 0x80) {
            fputc(c, f);
        } else if (c < 0x800) {
            fputc(0xC0 | c >> 6, f);
            fputc(0x80 | (c & 0x3F), f);
        } else if (c < 0x10000) {
            fputc(0xE0 | c >> 12, f);
            fputc(0x80 | (c >> 6 & 0x3F), f);
            fputc(0x80 | (c & 0x3F), f);
        } else {
            fputc(0xF0 | c >> 18, f);
            fputc(0x80 | (c >> 12 & 0x3F), f);
            fputc(0x80 | (c >> 6 & 0x3F), f);
            fputc(0x80 | (c & 0x3F), f);
        }
    }
    return fclose(f) == 0;
}

/* Reads the file in one of the given encodings and writes it as UTF-16 (with its mark) or ANSI. */
static int convert(const char *inFile, const char *outFile, int fromAnsi, int toUtf16)
{
    long n, count;
    int ok = 0, type;
    unsigned char *d = (unsigned char *)readFile(inFile, &n);
    unsigned int *text;
    if (!d) {
        keepWhole(inFile);
        keepWhole(outFile);
        return 0;
    }
    type = encodingOf(d, n);
    if (fromAnsi ? type <= 2 : type > 2 || marked(d, n)) {
        text = malloc((n + 1) * sizeof *text);
        count = decode(d, n, type, text);
        ok = writeText(outFile, text, count, toUtf16);
        free(text);
    }
    free(d);
    keepWhole(inFile);
    keepWhole(outFile);
    return ok;
}

int CvtSjis2UnicodeFile(const char *sjisFile, const char *unicodeFile)
{
    return convert(sjisFile, unicodeFile, 1, 1);
}

int CvtUnicode2SjisFile(const char *unicodeFile, const char *sjisFile)
{
    return convert(unicodeFile, sjisFile, 0, 0);
}

int CvtUnicodeS2UnicodeGFile(const char *unicodeFile, const char *outFile)
{
    return convert(unicodeFile, outFile, 0, 1);
}
