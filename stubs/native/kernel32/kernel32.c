/* Stand-in for the Windows kernel32.dll: only the functions the suite calls.
 * SetDllDirectoryA (004 ZalvinorAlprApi.vb, 016 MainRunner.vb) keeps the directory added to the
 * DLL search path; Mono finds the native stand-ins beside the assemblies, so nothing reads it.
 * NULL clears it. Returns nonzero on success, as the Windows function does. */
#include <stdlib.h>
#include <string.h>

static char *dll_directory;

long long SetDllDirectoryA(const char *path)
{
    char *copy = path ? strdup(path) : NULL;
    if (path && !copy)
        return 0;
    free(dll_directory);
    dll_directory = copy;
    return 1;
}
