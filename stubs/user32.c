/* Stand-in for user32.dll (Windows only): the three functions FT.vb declares, on X11.
   Built as libuser32.so beside FungoTimer.exe, where Mono looks first. Handles are X window ids. */
#include <string.h>
#include <X11/Xlib.h>
#include <X11/Xutil.h>

typedef struct { int Left, Top, Right, Bottom; } RECT;

static Display *dpy;

static Display *display(void)
{
    if (!dpy)
        dpy = XOpenDisplay(NULL);
    return dpy;
}

/* The top-level window (child of the root) whose WM_CLASS class is lpClassName.
   FT.vb always passes a NULL lpWindowName, so the title is not compared. */
int FindWindowA(const char *lpClassName, const char *lpWindowName)
{
    Display *d = display();
    Window root, parent, *children, found = 0;
    unsigned int n, i;
    if (!d || !XQueryTree(d, DefaultRootWindow(d), &root, &parent, &children, &n))
        return 0;
    for (i = 0; i < n && !found; i++) {
        XClassHint hint;
        if (!XGetClassHint(d, children[i], &hint))
            continue;
        if (hint.res_class && strcmp(hint.res_class, lpClassName) == 0)
            found = children[i];
        XFree(hint.res_name);
        XFree(hint.res_class);
    }
    if (children)
        XFree(children);
    return (int)found;
}

/* The top-level window that holds the input focus. */
int GetForegroundWindow(void)
{
    Display *d = display();
    Window focus, root, parent, *children;
    unsigned int n;
    int revert;
    if (!d)
        return 0;
    XGetInputFocus(d, &focus, &revert);
    while (focus != None && focus != PointerRoot && focus != DefaultRootWindow(d)) {
        if (!XQueryTree(d, focus, &root, &parent, &children, &n))
            return 0;
        if (children)
            XFree(children);
        if (parent == root)
            return (int)focus;
        focus = parent;
    }
    return 0;
}

/* The window's outer edges, border included, on the screen. */
int GetWindowRect(int hWnd, RECT *lpRect)
{
    Display *d = display();
    XWindowAttributes attr;
    Window child;
    if (!d || !XGetWindowAttributes(d, hWnd, &attr)
        || !XTranslateCoordinates(d, hWnd, attr.root, -attr.border_width, -attr.border_width,
                                  &lpRect->Left, &lpRect->Top, &child))
        return 0;
    lpRect->Right = lpRect->Left + attr.width + 2 * attr.border_width;
    lpRect->Bottom = lpRect->Top + attr.height + 2 * attr.border_width;
    return 1;
}
