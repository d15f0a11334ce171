/* Stand-in for Windows' user32, which Mono lacks: the few calls the parts make, answered on the
 * X server the windows show on. Built into libuser32.so; Mono finds it through LD_LIBRARY_PATH.
 * The desktop is not rebuilt: SystemParametersInfoA only reports what it was asked. */
#include <stdio.h>
#include <string.h>
#include <X11/Xlib.h>
#include <X11/Xutil.h>

typedef unsigned long HWND;

#define SPI_SETDESKWALLPAPER 20

static int ignore_error(Display *display, XErrorEvent *error)
{
    return 0;
}

static HWND find_in(Display *display, Window window, const char *className, const char *windowName)
{
    Window root, parent, *children = NULL;
    unsigned int count, i;
    HWND found = 0;
    char *name = NULL;
    XClassHint hint = { NULL, NULL };

    if (XFetchName(display, window, &name) && (!windowName || strcmp(name, windowName) == 0) &&
        (!className || (XGetClassHint(display, window, &hint) && strcmp(hint.res_class, className) == 0)))
        found = window;
    if (name) XFree(name);
    if (hint.res_name) XFree(hint.res_name);
    if (hint.res_class) XFree(hint.res_class);
    if (!found && XQueryTree(display, window, &root, &parent, &children, &count)) {
        for (i = 0; i < count && !found; i++)
            found = find_in(display, children[i], className, windowName);
        if (children) XFree(children);
    }
    return found;
}

/* The first window, from the root down, whose WM_NAME and WM_CLASS class match; NULL matches any. */
HWND FindWindowA(const char *lpClassName, const char *lpWindowName)
{
    Display *display = XOpenDisplay(NULL);
    XErrorHandler previous;
    HWND found;

    if (!display) return 0;
    previous = XSetErrorHandler(ignore_error);
    found = find_in(display, DefaultRootWindow(display), lpClassName, lpWindowName);
    XSync(display, False);
    XSetErrorHandler(previous);
    XCloseDisplay(display);
    return found;
}

int SystemParametersInfoA(unsigned int uiAction, unsigned int uiParam, const char *pvParam, unsigned int fWinIni)
{
    if (uiAction != SPI_SETDESKWALLPAPER) return 0;
    fprintf(stderr, "user32 stand-in: SystemParametersInfoA(SPI_SETDESKWALLPAPER, \"%s\", fWinIni %u)\n",
            pvParam ? pvParam : "", fWinIni);
    return 1;
}
