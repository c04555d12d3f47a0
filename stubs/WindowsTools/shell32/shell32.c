/*
 * Stand-in for shell32.dll's SHGetSpecialFolderPath (Windows-only), built as libshell32.so,
 * which Mono loads for "shell32.dll" from the calling program's folder. The folder asked for by
 * its CSIDL number n is read from the environment variable SHELL32_FOLDER_<n>, set for the run;
 * an unset one answers FALSE with an empty path.
 */
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

#define MAX_PATH 260

int SHGetSpecialFolderPath(void *owner, char *path, int folder, int create)
{
    char name[32];
    const char *value;

    (void)owner;
    (void)create;
    snprintf(name, sizeof name, "SHELL32_FOLDER_%d", folder);
    value = getenv(name);
    if (value == NULL)
    {
        path[0] = '\0';
        return 0;
    }
    strncpy(path, value, MAX_PATH - 1);
    path[MAX_PATH - 1] = '\0';
    return 1;
}
