/* Stand-in for CoreDll.dll, the Windows CE system library, for PackeSta under Mono on X11.
   Only the two calls PackeSta declares: ShowWindow (6 = minimize) and keybd_event. */
#include <X11/Xlib.h>
#include <X11/Xatom.h>
#include <X11/keysym.h>
#include <X11/extensions/XTest.h>

#define SW_MINIMIZE 6
#define KEYEVENTF_KEYUP 2

static Display *open_display(void)
{
    static Display *display;
    if (display == NULL)
        display = XOpenDisplay(NULL);
    return display;
}

/* The window the window manager manages carries WM_STATE: walk up to it from hWnd. */
static Window managed_window(Display *display, Window w)
{
    Atom wm_state = XInternAtom(display, "WM_STATE", False);
    while (w != 0) {
        Atom type;
        int format;
        unsigned long items, after;
        unsigned char *data = NULL;
        Window root, parent, *children = NULL;
        unsigned int count;
        if (XGetWindowProperty(display, w, wm_state, 0, 2, False, AnyPropertyType, &type, &format,
                               &items, &after, &data) == Success && data != NULL) {
            XFree(data);
            if (type != None)
                return w;
        }
        if (!XQueryTree(display, w, &root, &parent, &children, &count))
            return 0;
        if (children != NULL)
            XFree(children);
        if (parent == root)
            return w;
        w = parent;
    }
    return 0;
}

int ShowWindow(int hWnd, int nCmdShow)
{
    Display *display = open_display();
    Window w;
    int done = 0;
    if (display == NULL || nCmdShow != SW_MINIMIZE)
        return 0;
    w = managed_window(display, (Window)(unsigned int)hWnd);
    if (w != 0)
        done = XIconifyWindow(display, w, DefaultScreen(display)) != 0;
    XFlush(display);
    return done;
}

void keybd_event(unsigned char bVk, unsigned char bScan, unsigned int dwFlags, unsigned int dwExtraInfo)
{
    Display *display = open_display();
    KeySym sym;
    (void)bScan;
    (void)dwExtraInfo;
    if (display == NULL)
        return;
    switch (bVk) {
    case 0x09: sym = XK_Tab; break;
    case 0x10: sym = XK_Shift_L; break;
    default: return;
    }
    XTestFakeKeyEvent(display, XKeysymToKeycode(display, sym), !(dwFlags & KEYEVENTF_KEYUP), CurrentTime);
    XFlush(display);
}
