/* Stand-in for kernel32.dll's SetDllDirectoryA (Windows-only): Mono finds the native stand-ins beside the
 * programs, so nothing is added to a search path. Like the original it succeeds (nonzero; a 64-bit Long, as
 * the callers declare it) for an existing directory or NULL, and fails (0) otherwise. */
#include <sys/stat.h>

long SetDllDirectoryA(const char *path)
{
    struct stat st;
    return !path || (stat(path, &st) == 0 && S_ISDIR(st.st_mode));
}
