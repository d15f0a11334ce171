/* Stand-in for Windows' user32, which Mono lacks: the few calls the parts make, answered on the
 * X server the windows show on. Built into libuser32.so; Mono finds it through LD_LIBRARY_PATH.
 * The desktop is not rebuilt: SystemParametersInfoA only reports what it was asked. The clipboard
 * viewer chain watches the X CLIPBOARD selection's owner and posts window messages the way Mono's
 * X11 driver reads them (a ClientMessage of type _SWF_PostMessageAtom). */
#include <pthread.h>
#include <stdio.h>
#include <string.h>
#include <X11/Xlib.h>
#include <X11/Xutil.h>
#include <X11/extensions/Xfixes.h>

typedef unsigned long HWND;

#define SPI_SETDESKWALLPAPER 20
#define WM_DRAWCLIPBOARD 0x0308
#define WM_CHANGECBCHAIN 0x030D

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static Display *post_display;
static HWND chain_head;
static int watching;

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

static void post(HWND hWnd, long msg, long wParam, long lParam)
{
    XEvent event;
    XErrorHandler previous;

    pthread_mutex_lock(&lock);
    if (!post_display) post_display = XOpenDisplay(NULL);
    if (post_display) {
        memset(&event, 0, sizeof event);
        event.xclient.type = ClientMessage;
        event.xclient.window = hWnd;
        event.xclient.message_type = XInternAtom(post_display, "_SWF_PostMessageAtom", False);
        event.xclient.format = 32;
        event.xclient.data.l[0] = hWnd;
        event.xclient.data.l[1] = msg;
        event.xclient.data.l[2] = wParam;
        event.xclient.data.l[3] = lParam;
        previous = XSetErrorHandler(ignore_error);
        XSendEvent(post_display, hWnd, False, NoEventMask, &event);
        XSync(post_display, False);
        XSetErrorHandler(previous);
    }
    pthread_mutex_unlock(&lock);
}

/* Sends the head of the chain WM_DRAWCLIPBOARD each time the CLIPBOARD selection changes owner. */
static void *watch_clipboard(void *unused)
{
    Display *display = XOpenDisplay(NULL);
    int event_base, error_base;
    XEvent event;
    HWND head;

    if (!display || !XFixesQueryExtension(display, &event_base, &error_base)) return NULL;
    XFixesSelectSelectionInput(display, DefaultRootWindow(display), XInternAtom(display, "CLIPBOARD", False),
                               XFixesSetSelectionOwnerNotifyMask);
    for (;;) {
        XNextEvent(display, &event);
        if (event.type != event_base + XFixesSelectionNotify) continue;
        pthread_mutex_lock(&lock);
        head = chain_head;
        pthread_mutex_unlock(&lock);
        if (head) post(head, WM_DRAWCLIPBOARD, 0, 0);
    }
    return NULL;
}

HWND SetClipboardViewer(HWND hWndNewViewer)
{
    HWND previous;
    pthread_t thread;

    pthread_mutex_lock(&lock);
    previous = chain_head;
    chain_head = hWndNewViewer;
    if (!watching && pthread_create(&thread, NULL, watch_clipboard, NULL) == 0) {
        pthread_detach(thread);
        watching = 1;
    }
    pthread_mutex_unlock(&lock);
    fprintf(stderr, "user32 stand-in: SetClipboardViewer(0x%lx) joins the clipboard chain before 0x%lx\n",
            hWndNewViewer, previous);
    post(hWndNewViewer, WM_DRAWCLIPBOARD, 0, 0);
    return previous;
}

int ChangeClipboardChain(HWND hWndRemove, HWND hWndNewNext)
{
    HWND head;

    pthread_mutex_lock(&lock);
    head = chain_head;
    if (head == hWndRemove) chain_head = hWndNewNext;
    pthread_mutex_unlock(&lock);
    fprintf(stderr, "user32 stand-in: ChangeClipboardChain(0x%lx, 0x%lx) leaves the clipboard chain\n",
            hWndRemove, hWndNewNext);
    if (head != hWndRemove && head) post(head, WM_CHANGECBCHAIN, (long)hWndRemove, (long)hWndNewNext);
    return 1;
}

long SendMessageA(HWND hWnd, unsigned int Msg, long wParam, long lParam)
{
    post(hWnd, Msg, wParam, lParam);
    return 0;
}
