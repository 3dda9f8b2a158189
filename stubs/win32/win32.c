/* Stand-in for the Windows DLL calls the program makes: winmm timeGetTime and PlaySound,
   user32 GetClientRect. Mapped here by dllmap lines in Bve/App.config. */
#include <dlfcn.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <time.h>
#include <unistd.h>

typedef struct { int32_t left, top, right, bottom; } RECT;
typedef struct { int x, y, width, height; char rest[256]; } XWindowAttributes;

static void *display;
static int (*pXGetWindowAttributes)(void *, unsigned long, XWindowAttributes *);
static int (*pXQueryTree)(void *, unsigned long, unsigned long *, unsigned long *, unsigned long **, unsigned int *);
static int (*pXFree)(void *);

uint32_t timeGetTime(void)
{
    struct timespec ts;
    clock_gettime(CLOCK_MONOTONIC, &ts);
    return (uint32_t)((uint64_t)ts.tv_sec * 1000 + ts.tv_nsec / 1000000);
}

/* hWnd is the X window id that a Control.Handle holds under Mono's X11 driver. Without a window
   manager Mono's client window can overhang its parent, so the size is the part inside the parent. */
int GetClientRect(int32_t hWnd, RECT *rect)
{
    XWindowAttributes wa, pa;
    unsigned long root, parent, *children;
    unsigned int n;
    if (!display) {
        void *x11 = dlopen("libX11.so.6", RTLD_NOW);
        void *(*pXOpenDisplay)(const char *) = x11 ? dlsym(x11, "XOpenDisplay") : NULL;
        pXGetWindowAttributes = x11 ? dlsym(x11, "XGetWindowAttributes") : NULL;
        pXQueryTree = x11 ? dlsym(x11, "XQueryTree") : NULL;
        pXFree = x11 ? dlsym(x11, "XFree") : NULL;
        if (!pXOpenDisplay || !pXGetWindowAttributes || !pXQueryTree || !pXFree || !(display = pXOpenDisplay(NULL)))
            return 0;
    }
    if (!pXGetWindowAttributes(display, (unsigned long)(uint32_t)hWnd, &wa))
        return 0;
    if (pXQueryTree(display, (unsigned long)(uint32_t)hWnd, &root, &parent, &children, &n)) {
        if (children)
            pXFree(children);
        if (parent != root && pXGetWindowAttributes(display, parent, &pa)) {
            if (wa.width > pa.width - wa.x)
                wa.width = pa.width - wa.x;
            if (wa.height > pa.height - wa.y)
                wa.height = pa.height - wa.y;
        }
    }
    rect->left = 0;
    rect->top = 0;
    rect->right = wa.width;
    rect->bottom = wa.height;
    return 1;
}

/* A sound device: plays nothing, answers whether the file is there (Ansi name, \ read as /). */
int PlaySound(const char *name, int32_t hmod, int32_t flags)
{
    char *path, *p;
    int found;
    if (!name)
        return 0;
    path = strdup(name);
    for (p = path; *p; p++)
        if (*p == '\\')
            *p = '/';
    found = access(path, F_OK) == 0;
    free(path);
    return found;
}
