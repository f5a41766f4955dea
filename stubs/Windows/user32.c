/*
 * Stand-in for Windows' user32.dll GetLastInputInfo, which frmMain's idle timer (Timer1_Tick) calls
 * through P/Invoke to close the program after Settings.TimeOut minutes without input. Mono has no
 * user32; scripts/setup.sh builds this file into .run/windows/libuser32.so, scripts/start.sh maps
 * "user32.dll" to it in Melvirel.exe.config (<dllmap>), and scripts/test.sh puts its folder on
 * LD_LIBRARY_PATH, where Mono finds "user32.dll" as libuser32.so in the test process.
 *
 * LASTINPUTINFO.dwTime is the tick count (Environment.TickCount: milliseconds of CLOCK_MONOTONIC
 * under Mono) of the last keyboard or mouse input. The X server's idle time comes from the
 * MIT-SCREEN-SAVER extension (libXss, loaded at run time); without a display or libXss the last
 * input is "now", so the program never counts as idle.
 */
#include <dlfcn.h>
#include <stdint.h>
#include <time.h>

typedef struct { uint32_t cbSize; uint32_t dwTime; } LASTINPUTINFO;
typedef struct { unsigned long window; int state; int kind; unsigned long til_or_since;
                 unsigned long idle; unsigned long eventMask; } XScreenSaverInfo;

static void *display;
static unsigned long (*root_window)(void *);
static XScreenSaverInfo *(*alloc_info)(void);
static int (*query_info)(void *, unsigned long, XScreenSaverInfo *);

static unsigned long idle_milliseconds(void)
{
    static int tried;
    static XScreenSaverInfo *info;
    if (!tried) {
        tried = 1;
        void *x11 = dlopen("libX11.so.6", RTLD_NOW);
        void *xss = dlopen("libXss.so.1", RTLD_NOW);
        if (x11 && xss) {
            void *(*open_display)(const char *) = (void *(*)(const char *))dlsym(x11, "XOpenDisplay");
            root_window = (unsigned long (*)(void *))dlsym(x11, "XDefaultRootWindow");
            alloc_info = (XScreenSaverInfo *(*)(void))dlsym(xss, "XScreenSaverAllocInfo");
            query_info = (int (*)(void *, unsigned long, XScreenSaverInfo *))dlsym(xss, "XScreenSaverQueryInfo");
            if (open_display && root_window && alloc_info && query_info) display = open_display(0);
            if (display) info = alloc_info();
        }
    }
    if (display && info && query_info(display, root_window(display), info)) return info->idle;
    return 0;
}

int GetLastInputInfo(LASTINPUTINFO *plii)
{
    struct timespec now;
    if (!plii) return 0;
    clock_gettime(CLOCK_MONOTONIC, &now);
    uint32_t ticks = (uint32_t)(now.tv_sec * 1000 + now.tv_nsec / 1000000);
    plii->dwTime = ticks - (uint32_t)idle_milliseconds();
    return 1;
}
