/*
 * Stand-in for user32.dll, which does not exist here (see README).
 * Calls that would lock, shut down or move things on a real desktop only record themselves,
 * with their arguments, on standard error and return as Windows would on success; the window
 * functions further down work over the X server's real windows.
 */
#include <stdio.h>
#include <stdint.h>
#include <strings.h>
#include <X11/Xlib.h>
#include <X11/Xutil.h>

void ReleaseCapture(void)
{
    fprintf(stderr, "user32: ReleaseCapture()\n");
}

int32_t SendMessageA(int32_t hwnd, int32_t msg, int32_t wparam, void *lparam)
{
    fprintf(stderr, "user32: SendMessageA(%d, %d, %d)\n", hwnd, msg, wparam);
    return 0;
}

int32_t LockWorkStation(void)
{
    fprintf(stderr, "user32: LockWorkStation()\n");
    return 1;
}

int32_t ExitWindowsEx(int32_t flags, int32_t reserved)
{
    fprintf(stderr, "user32: ExitWindowsEx(%d, %d)\n", flags, reserved);
    return 1;
}

void keybd_event(uint8_t vk, uint8_t scan, int16_t flags, int16_t extra)
{
    fprintf(stderr, "user32: keybd_event(%d, %d, %d, %d)\n", vk, scan, flags, extra);
}

/*
 * The window functions work over the X server's real windows through Xlib, on a connection of
 * their own: a window handle is the X window id, the root's children are the top-level windows,
 * WM_NAME is a window's text and the class part of WM_CLASS its class name. Windows are given
 * top-most first, in Z order, as Windows gives them.
 */
static Display *dpy;
static XErrorHandler mono_handler;

/* A window can go away at any moment: an error on it is ignored, not fatal. */
static int ignore_error(Display *d, XErrorEvent *e)
{
    return 0;
}

/* Opens the connection once; errors are ignored until end() puts the process's handler back. */
static void begin(void)
{
    if (!dpy) dpy = XOpenDisplay(NULL);
    mono_handler = XSetErrorHandler(ignore_error);
}

static void end(void)
{
    XSetErrorHandler(mono_handler);
}

/* The children of w, bottom-most first (to XFree), their count in n and w's parent in parent. */
static Window *children(Window w, Window *parent, unsigned int *n)
{
    Window root, *list = NULL;
    if (!XQueryTree(dpy, w, &root, parent, &list, n)) *n = 0;
    return list;
}

/* Copies text into buf (at most max - 1 bytes and a null); returns its length in characters. */
static int32_t copy_text(const char *text, char *buf, int32_t max)
{
    int32_t i, chars = 0;
    for (i = 0; text && text[i] && i < max - 1; i++) {
        buf[i] = text[i];
        if ((text[i] & 0xC0) != 0x80) chars++;
    }
    buf[i] = 0;
    return chars;
}

typedef int32_t (*WNDENUMPROC)(int32_t hwnd, int32_t lparam);

int32_t EnumWindows(WNDENUMPROC proc, int32_t lparam)
{
    Window parent, *list;
    unsigned int n;
    begin();
    list = children(DefaultRootWindow(dpy), &parent, &n);
    end();
    while (n > 0 && proc((int32_t)list[n - 1], lparam)) n--;
    if (list) XFree(list);
    return 1;
}

/* GW_CHILD (5) gives the top-most child, GW_HWNDNEXT (2) the sibling just below. */
int32_t GetWindow(int32_t hwnd, int32_t cmd)
{
    Window parent = 0, *list, found = 0;
    unsigned int n, i;
    begin();
    list = children(hwnd, &parent, &n);
    if (cmd == 5 && n > 0)
        found = list[n - 1];
    if (cmd == 2 && parent) {
        if (list) XFree(list);
        list = children(parent, &parent, &n);
        for (i = 1; i < n; i++)
            if (list[i] == (Window)hwnd) found = list[i - 1];
    }
    end();
    if (list) XFree(list);
    return (intptr_t)found;
}

int32_t GetWindowTextA(int32_t hwnd, char *buf, int32_t max)
{
    char *name = NULL;
    int32_t len;
    begin();
    XFetchName(dpy, hwnd, &name);
    end();
    len = copy_text(name, buf, max);
    if (name) XFree(name);
    return len;
}

int32_t GetClassNameA(int32_t hwnd, char *buf, int32_t max)
{
    XClassHint hint = { NULL, NULL };
    int32_t len;
    begin();
    XGetClassHint(dpy, hwnd, &hint);
    end();
    len = copy_text(hint.res_class, buf, max);
    if (hint.res_name) XFree(hint.res_name);
    if (hint.res_class) XFree(hint.res_class);
    return len;
}

/* The first top-level window whose class and text match, case aside; a null one matches any. */
intptr_t FindWindowA(const char *klass, const char *name)
{
    Window parent, *list, found = 0;
    unsigned int n;
    char text[1024], cls[1024];
    begin();
    list = children(DefaultRootWindow(dpy), &parent, &n);
    end();
    while (n > 0 && !found) {
        n--;
        GetWindowTextA(list[n], text, sizeof text);
        GetClassNameA(list[n], cls, sizeof cls);
        if ((!klass || !strcasecmp(klass, cls)) && (!name || !strcasecmp(name, text)))
            found = list[n];
    }
    if (list) XFree(list);
    return (intptr_t)found;
}
