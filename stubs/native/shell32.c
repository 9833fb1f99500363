/* Stand-in for shell32's FindExecutable, which is Windows': the program that opens a file here is
   xdg-open, where it is on the PATH. Returns 2 (SE_ERR_FNF) for a missing file, 31
   (SE_ERR_NOASSOC) without xdg-open, and a value over 32 with its path in result. */
#include <stdlib.h>
#include <string.h>
#include <unistd.h>
#include "vbstring.h"

int FindExecutable(const char *file, const char *directory, char *result)
{
    char *name = unixPath(file), *path, *dir, candidate[4096];
    int found = access(name, F_OK) == 0;
    (void)directory;
    free(name);
    keepWhole(file);
    if (!found)
        return 2;
    path = strdup(getenv("PATH") ? getenv("PATH") : "");
    found = 0;
    for (dir = strtok(path, ":"); dir && !found; dir = strtok(NULL, ":")) {
        if (strlen(dir) >= sizeof candidate - 10)
            continue;
        strcpy(candidate, dir);
        strcat(candidate, "/xdg-open");
        found = access(candidate, X_OK) == 0;
    }
    free(path);
    if (!found)
        return 31;
    strcpy(result, candidate);
    return 42;
}
