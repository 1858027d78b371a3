/*
 * Stand-in for user32's window calls (FindWindowA, SendMessageA), which SetNTService's Declares
 * reach under Mono as libuser32.so. Mono's Windows Forms draws each form as an X11 window, a child
 * of the root window named (WM_NAME) by its Text, so these two work over Xlib on the display in
 * DISPLAY. Only these two functions, as SetNTService calls them. Built and installed by .ci/setup.
 */
#include <string.h>
#include <X11/Xlib.h>

#define WM_CLOSE 0x10

/* The display, opened on the first call and kept; NULL when none can be opened. */
static Display *display(void)
{
    static Display *dpy;
    if (!dpy)
        dpy = XOpenDisplay(NULL);
    return dpy;
}

/* A window that closes while it is looked at gives an X error, which is not the program's end. */
static int ignore_error(Display *dpy, XErrorEvent *error)
{
    return 0;
}

/* The top-level window whose name is title, as its number; 0 when there is none. The class
   decides nothing: the program passes none. */
int FindWindowA(const char *class_name, const char *title)
{
    Display *dpy = display();
    if (!dpy || !title)
        return 0;
    int (*old_handler)(Display *, XErrorEvent *) = XSetErrorHandler(ignore_error);
    Window root, parent, *children = NULL, found = 0;
    unsigned int count = 0;
    if (XQueryTree(dpy, DefaultRootWindow(dpy), &root, &parent, &children, &count)) {
        for (unsigned int i = 0; i < count && !found; i++) {
            char *name = NULL;
            if (XFetchName(dpy, children[i], &name) && name) {
                if (strcmp(name, title) == 0)
                    found = children[i];
                XFree(name);
            }
        }
        if (children)
            XFree(children);
    }
    XSync(dpy, False);
    XSetErrorHandler(old_handler);
    return (int)found;
}

/* WM_CLOSE asks the window to close as a window manager's close button does: WM_PROTOCOLS with
   WM_DELETE_WINDOW. Returns 0. */
int SendMessageA(long hwnd, int msg, int wparam, const char *lparam)
{
    Display *dpy = display();
    if (!dpy || !hwnd || msg != WM_CLOSE)
        return 0;
    XEvent event;
    memset(&event, 0, sizeof event);
    event.xclient.type = ClientMessage;
    event.xclient.window = (Window)hwnd;
    event.xclient.message_type = XInternAtom(dpy, "WM_PROTOCOLS", False);
    event.xclient.format = 32;
    event.xclient.data.l[0] = XInternAtom(dpy, "WM_DELETE_WINDOW", False);
    event.xclient.data.l[1] = CurrentTime;
    int (*old_handler)(Display *, XErrorEvent *) = XSetErrorHandler(ignore_error);
    XSendEvent(dpy, (Window)hwnd, False, NoEventMask, &event);
    XSync(dpy, False);
    XSetErrorHandler(old_handler);
    return 0;
}
