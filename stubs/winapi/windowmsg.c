/*
 * Stand-in for the user32 window messages between two programs (FindWindow, PostMessage).
 * Under Mono every form is an X window on one display: its handle is the client window
 * that Mono's X11 driver creates inside the titled top-level window, and Mono's message
 * loop takes a ClientMessage of type _SWF_PostMessageAtom as a posted window message
 * (hwnd, message, wParam, lParam). Part of libwinapi.so, mapped to user32.dll by App.config.
 */
#include <X11/Xatom.h>
#include <X11/Xlib.h>
#include <X11/Xutil.h>
#include <string.h>

static int has_title(Display *d, Window w, const char *title)
{
    Atom type, utf8 = XInternAtom(d, "UTF8_STRING", False);
    int format, match = 0;
    unsigned long count, rest;
    unsigned char *value = NULL;
    char *name = NULL;

    if (XGetWindowProperty(d, w, XInternAtom(d, "_NET_WM_NAME", False), 0, 1024, False, utf8,
                           &type, &format, &count, &rest, &value) == Success && value) {
        match = strcmp((char *)value, title) == 0;
        XFree(value);
        return match;
    }
    if (XFetchName(d, w, &name) && name) {
        match = strcmp(name, title) == 0;
        XFree(name);
    }
    return match;
}

/* The first window below w (depth first) whose title is title. */
static Window find_titled(Display *d, Window w, const char *title)
{
    Window root, parent, *children = NULL, found = 0;
    unsigned int n, i;

    if (has_title(d, w, title)) return w;
    if (!XQueryTree(d, w, &root, &parent, &children, &n)) return 0;
    for (i = 0; i < n && !found; i++) found = find_titled(d, children[i], title);
    if (children) XFree(children);
    return found;
}

/* The class name is not used: the windows are found by their title. */
long FindWindow(const char *className, const char *windowName)
{
    Display *d;
    Window w, root, parent, *children = NULL;
    unsigned int n;
    (void)className;

    if (windowName == NULL || (d = XOpenDisplay(NULL)) == NULL) return 0;
    w = find_titled(d, DefaultRootWindow(d), windowName);
    /* The form's handle is the client window inside the titled one. */
    if (w && XQueryTree(d, w, &root, &parent, &children, &n) && n > 0) w = children[0];
    if (children) XFree(children);
    XCloseDisplay(d);
    return (long)w;
}

int PostMessage(long hwnd, int msg, int wParam, int lParam)
{
    Display *d;
    XEvent e;
    Status sent;

    if (hwnd == 0 || (d = XOpenDisplay(NULL)) == NULL) return 0;
    memset(&e, 0, sizeof e);
    e.xclient.type = ClientMessage;
    e.xclient.window = (Window)hwnd;
    e.xclient.message_type = XInternAtom(d, "_SWF_PostMessageAtom", False);
    e.xclient.format = 32;
    e.xclient.data.l[0] = hwnd;
    e.xclient.data.l[1] = msg;
    e.xclient.data.l[2] = wParam;
    e.xclient.data.l[3] = lParam;
    sent = XSendEvent(d, (Window)hwnd, False, NoEventMask, &e);
    XCloseDisplay(d);
    return sent != 0;
}
