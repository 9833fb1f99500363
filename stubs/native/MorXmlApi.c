/* Plain stand-in for MorXmlApi.dll's GetStyFromDocument, a Windows library that can't be had here:
   it does not read the document's format; it writes the document's bytes as the style file, so
   that the program's own steps after it run. Returns false where it can't read or write. */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include "vbstring.h"

int GetStyFromDocument(const char *docPath, const char *styPath)
{
    FILE *in = openFile(docPath, "rb"), *out = in ? openFile(styPath, "wb") : NULL;
    char buffer[4096];
    size_t n;
    int ok = in && out;
    while (ok && (n = fread(buffer, 1, sizeof buffer, in)) > 0)
        fwrite(buffer, 1, n, out);
    if (in)
        fclose(in);
    if (out && fclose(out) != 0)
        ok = 0;
    keepWhole(docPath);
    keepWhole(styPath);
    return ok;
}
