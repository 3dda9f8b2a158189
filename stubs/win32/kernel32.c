/* Stand-in for the kernel32 calls that load the ATS plug-in (CAtsAgent): LoadLibraryA,
   GetProcAddress and FreeLibrary over dlopen, dlsym and dlclose. A Windows path's \ is read as /,
   and a path part that does not exist as written is looked up ignoring case. */
#include <dirent.h>
#include <dlfcn.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>
#include <unistd.h>

static void resolve(char *path)
{
    char *start = path, *end, saved, c0;
    const char *dir;
    struct dirent *e;
    DIR *d;
    while (*start) {
        while (*start == '/')
            start++;
        end = start + strcspn(start, "/");
        saved = *end;
        *end = 0;
        if (*start && access(path, F_OK) != 0) {
            dir = ".";
            c0 = 0;
            if (start > path) {
                c0 = start[-1];
                start[-1] = 0;
                dir = start - 1 == path ? "/" : path;
            }
            if ((d = opendir(dir))) {
                while ((e = readdir(d)))
                    if (strcasecmp(e->d_name, start) == 0) {
                        memcpy(start, e->d_name, end - start);
                        break;
                    }
                closedir(d);
            }
            if (c0)
                start[-1] = c0;
        }
        *end = saved;
        start = end;
    }
}

void *LoadLibraryA(const char *name)
{
    char *path = strdup(name), *p;
    void *h;
    for (p = path; *p; p++)
        if (*p == '\\')
            *p = '/';
    if (access(path, F_OK) != 0)
        resolve(path);
    h = dlopen(path, RTLD_NOW | RTLD_LOCAL);
    free(path);
    return h;
}

void *GetProcAddress(void *module, const char *name)
{
    return dlsym(module, name);
}

int FreeLibrary(void *module)
{
    return dlclose(module) == 0;
}
