/* Stand-in for Windows' user32: finds windows in the X display of $DISPLAY. */
#include <X11/Xlib.h>
#include <X11/Xatom.h>
#include <string.h>

static Display *display;

/* Windows may vanish while the tree is walked; their errors are ignored. */
static int ignore(Display *d, XErrorEvent *e) { return 0; }

static Window find(Window w, const char *title) {
    Window root, parent, *children, found = 0;
    unsigned int n, i;
    char *name = NULL;
    if (XFetchName(display, w, &name) && name) {
        if (strcmp(name, title) == 0) found = w;
        XFree(name);
    }
    if (!found && XQueryTree(display, w, &root, &parent, &children, &n)) {
        for (i = 0; i < n && !found; i++) found = find(children[i], title);
        if (children) XFree(children);
    }
    return found;
}

/* The window whose WM_NAME is the title; the class is ignored. 0 when none. */
int FindWindowA(const char *class_name, const char *title) {
    int (*old)(Display *, XErrorEvent *);
    Window found;
    if (!title || (!display && !(display = XOpenDisplay(NULL)))) return 0;
    old = XSetErrorHandler(ignore);
    found = find(DefaultRootWindow(display), title);
    XSync(display, False);
    XSetErrorHandler(old);
    return (int)found;
}

/* The window's _NET_WM_PID. */
int GetWindowThreadProcessId(int hwnd, int *pid) {
    Atom type;
    int format;
    unsigned long count, after;
    unsigned char *data = NULL;
    int (*old)(Display *, XErrorEvent *) = XSetErrorHandler(ignore);
    *pid = 0;
    if (display && XGetWindowProperty(display, hwnd, XInternAtom(display, "_NET_WM_PID", False), 0, 1,
                                      False, XA_CARDINAL, &type, &format, &count, &after, &data) == Success
        && count == 1)
        *pid = (int)*(unsigned long *)data;
    if (data) XFree(data);
    XSetErrorHandler(old);
    return 0;
}
