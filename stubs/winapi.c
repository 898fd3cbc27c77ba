/* Stand-in for the Windows DLLs user32 and kernel32, which an X display does not have: only the six
   functions that the program declares, with the widths of its Declare lines (VB Integer is 32 bits,
   Boolean a 4-byte BOOL). Mono reaches it through the dllmap of App.config. */
#include <errno.h>
#include <stdint.h>
#include <time.h>
#include <X11/Xlib.h>

typedef struct { int32_t x, y; } POINT;

static Display *display(void)
{
    static Display *dpy;
    if (!dpy) dpy = XOpenDisplay(NULL);
    return dpy;
}

/* The pointer position on the X display. */
int32_t GetCursorPos(POINT *point)
{
    Display *dpy = display();
    Window root, child;
    int x, y, wx, wy;
    unsigned int mask;
    if (!dpy || !XQueryPointer(dpy, DefaultRootWindow(dpy), &root, &child, &x, &y, &wx, &wy, &mask)) return 0;
    point->x = x;
    point->y = y;
    return 1;
}

/* Negative while the key is down, read from the X server's keyboard state; letters only. */
int32_t GetAsyncKeyState(int32_t vKey)
{
    Display *dpy = display();
    char keys[32];
    KeyCode code;
    if (!dpy || vKey < 'A' || vKey > 'Z') return 0;
    code = XKeysymToKeycode(dpy, (KeySym)(vKey - 'A' + 'a'));
    XQueryKeymap(dpy, keys);
    return code && (keys[code / 8] & (1 << (code % 8))) ? -32768 : 0;
}

void Sleep(int32_t dwMilliseconds)
{
    struct timespec t = { dwMilliseconds / 1000, (dwMilliseconds % 1000) * 1000000L };
    while (nanosleep(&t, &t) == -1 && errno == EINTR);
}

/* An X display has no system menu: each window gets a count of the seven entries of a standard one. */
#define MF_BYPOSITION 0x400
static struct { int32_t hwnd, count; } menus[64];
static int used;

int32_t GetSystemMenu(int32_t hwnd, int32_t bRevert)
{
    int i;
    for (i = 0; i < used && menus[i].hwnd != hwnd; i++);
    if (i == used) {
        if (used == 64) return 0;
        menus[used].hwnd = hwnd;
        menus[used++].count = 7;
    }
    return i + 1;
}

int32_t GetMenuItemCount(int32_t hMenu)
{
    return hMenu > 0 && hMenu <= used ? menus[hMenu - 1].count : -1;
}

int32_t RemoveMenu(int32_t hMenu, int32_t nPosition, int32_t wFlags)
{
    if (hMenu < 1 || hMenu > used || !(wFlags & MF_BYPOSITION)) return 0;
    if (nPosition < 0 || nPosition >= menus[hMenu - 1].count) return 0;
    menus[hMenu - 1].count--;
    return 1;
}
