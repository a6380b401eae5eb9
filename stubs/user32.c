/* Stand-in for the few functions of Windows' user32.dll that MixWButtons calls, over Xlib on the
 * X display: window handles are X window ids. Built as libuser32.so beside MixWButtons.exe, where
 * Mono finds it for "user32" and "user32.dll". X has no window menu, so the menu calls only
 * answer success. */
#include <X11/Xlib.h>
#include <string.h>

typedef int (*EnumProc)(int hwnd, int lParam);

static Display *dpy;
static int failed;
static int (*previous)(Display *, XErrorEvent *);

/* A window that is gone must not end the process: errors on this connection are only noted. */
static int on_error(Display *d, XErrorEvent *e)
{
    if (d == dpy) {
        failed = 1;
        return 0;
    }
    return previous ? previous(d, e) : 0;
}

/* The handler is set at each call, as Mono may have set its own after the first. */
static Display *display(void)
{
    int (*current)(Display *, XErrorEvent *);
    if (!dpy)
        dpy = XOpenDisplay(NULL);
    current = XSetErrorHandler(on_error);
    if (current != on_error)
        previous = current;
    failed = 0;
    return dpy;
}

int GetDesktopWindow(void)
{
    return (int)DefaultRootWindow(display());
}

/* Copies the title into buf, cch counting the closing zero; 0 for a window that does not exist. */
int GetWindowTextA(int hwnd, char *buf, int cch)
{
    char *name = NULL;
    int n = 0;
    if (cch <= 0)
        return 0;
    if (XFetchName(display(), (Window)hwnd, &name) && name) {
        n = strlen(name);
        if (n > cch - 1)
            n = cch - 1;
        memcpy(buf, name, n);
        XFree(name);
    }
    buf[n] = 0;
    return n;
}

int GetWindowTextLengthA(int hwnd)
{
    char *name = NULL;
    int n = 0;
    if (XFetchName(display(), (Window)hwnd, &name) && name) {
        n = strlen(name);
        XFree(name);
    }
    return n;
}

static int walk(Window parent, EnumProc proc, int lParam)
{
    Window root, up, *children = NULL;
    unsigned int count = 0, i;
    int go = 1;
    if (!XQueryTree(display(), parent, &root, &up, &children, &count))
        return 1;
    for (i = 0; i < count && go; i++)
        go = proc((int)children[i], lParam) && walk(children[i], proc, lParam);
    if (children)
        XFree(children);
    return go;
}

/* Calls proc for every window below parent until it returns 0; then returns 0. */
int EnumChildWindows(int hWndParent, EnumProc proc, int lParam)
{
    return walk((Window)hWndParent, proc, lParam);
}

int SetForegroundWindow(int hwnd)
{
    XRaiseWindow(display(), (Window)hwnd);
    XSetInputFocus(dpy, (Window)hwnd, RevertToParent, CurrentTime);
    XSync(dpy, False);
    return !failed;
}

/* Only WM_CLOSE is known: the window is asked to close the X way, with WM_DELETE_WINDOW. */
int PostMessageA(int hwnd, int msg, int wParam, int lParam)
{
    XEvent ev;
    if (msg != 0x10)
        return 0;
    memset(&ev, 0, sizeof ev);
    ev.xclient.type = ClientMessage;
    ev.xclient.window = (Window)hwnd;
    ev.xclient.message_type = XInternAtom(display(), "WM_PROTOCOLS", False);
    ev.xclient.format = 32;
    ev.xclient.data.l[0] = XInternAtom(dpy, "WM_DELETE_WINDOW", False);
    ev.xclient.data.l[1] = CurrentTime;
    XSendEvent(dpy, (Window)hwnd, False, NoEventMask, &ev);
    XSync(dpy, False);
    return !failed;
}

void *GetSystemMenu(void *hWnd, int bRevert)
{
    return (void *)1;
}

int InsertMenu(void *hMenu, int uPosition, int uFlags, void *uIDNewItem, const char *lpNewItem)
{
    return 1;
}
