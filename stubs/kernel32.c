/*
 * Stand-in for Windows' kernel32 LoadLibrary and FreeLibrary, which Reader calls to load its
 * driver: dlopen and dlclose, with the path's backslashes turned into slashes. The assembly's
 * .config maps Kernel32.dll here, as Mono's own config maps it to the runtime itself.
 */
#include <dlfcn.h>
#include <stdlib.h>
#include <string.h>

__attribute__((visibility("default"))) void *LoadLibrary(const char *lpFileName)
{
    char *path = strdup(lpFileName);
    for (char *p = path; *p; p++)
        if (*p == '\\')
            *p = '/';
    void *handle = dlopen(path, RTLD_NOW);
    free(path);
    return handle;
}

__attribute__((visibility("default"))) int FreeLibrary(void *hModule)
{
    return dlclose(hModule) == 0;
}
