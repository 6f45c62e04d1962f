/* Stand-in for Windows' user32.dll, which Mono lacks: the one call the program makes of it,
   ShowWindow, as libuser32.so. Under Mono's X11 driver a window handle is an X window; this
   iconifies its top-level window (the first ancestor carrying WM_PROTOCOLS), which a window
   manager then minimizes, and answers whether the window was visible before, as Windows does. */
#include <X11/Xlib.h>
#include <X11/Xutil.h>

int ShowWindow(void *hWnd, int nCmdShow)
{
    (void)nCmdShow; /* the program sends only SW_SHOWMINIMIZED */
    Display *d = XOpenDisplay(NULL);
    if (!d)
        return 0;
    Window w = (Window)hWnd, root, parent, *children;
    unsigned int n;
    Atom *protocols;
    int count = 0;
    XWindowAttributes a;
    int visible = XGetWindowAttributes(d, w, &a) && a.map_state == IsViewable;
    while (!XGetWMProtocols(d, w, &protocols, &count)) {
        if (!XQueryTree(d, w, &root, &parent, &children, &n))
            break;
        if (children)
            XFree(children);
        if (parent == root || !parent)
            break;
        w = parent;
    }
    if (count > 0)
        XFree(protocols);
    XIconifyWindow(d, w, DefaultScreen(d));
    XCloseDisplay(d);
    return visible;
}
