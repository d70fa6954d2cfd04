/* Stand-in for the Windows calls that the project declares from user32.dll and kernel32.dll, which Linux does
 * not have. A part that makes such calls builds this file with gcc (NativeStandIn in its project file, see
 * Directory.Build.targets) into libwin32console.so, and its .dll.config (or App.config) maps the DLL names to it
 * with a Mono dllmap, so the DllImport / Declare lines stay as written.
 *
 * fe_pdv (011, Motore.vb): under Mono on Linux a console program has no console window: GetConsoleWindow
 * answers NULL, as Windows does for a process without one, and ShowWindow on that handle changes nothing and
 * answers FALSE (the window was not visible before).
 *
 * The dashboard (004/005): Mono's WinForms draws its windows on the X server, and a window handle is the X
 * window's id, so the window calls act on the X windows of the display ($DISPLAY): a caption is the window's
 * WM_NAME, the top-level windows are the children of the root window, SetParent reparents the top-level window
 * that holds the given one, SetForegroundWindow raises it and gives it the input focus. Strings come as UTF-8
 * (CharSet.Ansi, and Auto under Mono on Linux) or, for FindWindowEx, as UTF-16 (CharSet.Unicode). */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <X11/Xlib.h>

intptr_t GetConsoleWindow(void) { return 0; }

int ShowWindow(intptr_t hWnd, int nCmdShow) { (void)hWnd; (void)nCmdShow; return 0; }

static Display *display(void)
{
    static Display *d;
    if (!d)
        d = XOpenDisplay(NULL);
    return d;
}

/* X errors (a window that went away meanwhile) make the call fail instead of ending the program. */
static int ignore_error(Display *d, XErrorEvent *e) { (void)d; (void)e; return 0; }

static Display *open_display(void)
{
    Display *d = display();
    if (d)
        XSetErrorHandler(ignore_error);
    return d;
}

static void utf16_to_utf8(const uint16_t *in, char *out, size_t size)
{
    size_t n = 0;
    for (; in && *in && n + 4 < size; in++) {
        uint32_t c = *in;
        if (c >= 0xD800 && c < 0xDC00 && in[1] >= 0xDC00 && in[1] < 0xE000) {
            c = 0x10000 + ((c - 0xD800) << 10) + (in[1] - 0xDC00);
            in++;
        }
        if (c < 0x80) out[n++] = (char)c;
        else if (c < 0x800) { out[n++] = (char)(0xC0 | c >> 6); out[n++] = (char)(0x80 | (c & 0x3F)); }
        else if (c < 0x10000) { out[n++] = (char)(0xE0 | c >> 12); out[n++] = (char)(0x80 | (c >> 6 & 0x3F)); out[n++] = (char)(0x80 | (c & 0x3F)); }
        else { out[n++] = (char)(0xF0 | c >> 18); out[n++] = (char)(0x80 | (c >> 12 & 0x3F)); out[n++] = (char)(0x80 | (c >> 6 & 0x3F)); out[n++] = (char)(0x80 | (c & 0x3F)); }
    }
    out[n] = 0;
}

/* The WM_NAME of a window, or an empty string; free it with free(). */
static char *window_name(Display *d, Window w)
{
    char *name = NULL, *copy;
    if (!XFetchName(d, w, &name) || !name)
        return strdup("");
    copy = strdup(name);
    XFree(name);
    return copy;
}

/* The first child of parent after childAfter (or from the first, if childAfter is 0) whose caption is title
 * (any caption if title is NULL), searching the children's children too when deep is set. */
static Window find_child(Display *d, Window parent, Window childAfter, const char *title, int deep)
{
    Window root, up, *children = NULL, found = 0;
    unsigned int n, i;
    int started = childAfter == 0;
    if (!XQueryTree(d, parent, &root, &up, &children, &n))
        return 0;
    for (i = 0; i < n && !found; i++) {
        if (!started) {
            started = children[i] == childAfter;
            continue;
        }
        char *name = window_name(d, children[i]);
        if (!title || strcmp(name, title) == 0)
            found = children[i];
        free(name);
        if (!found && deep)
            found = find_child(d, children[i], 0, title, 1);
    }
    if (children)
        XFree(children);
    return found;
}

intptr_t FindWindow(const char *className, const char *windowName)
{
    Display *d = open_display();
    (void)className;
    return d ? (intptr_t)find_child(d, DefaultRootWindow(d), 0, windowName, 1) : 0;
}

intptr_t FindWindowEx(intptr_t parent, intptr_t childAfter, const uint16_t *className, const uint16_t *windowName)
{
    char title[1024];
    Display *d = open_display();
    (void)className;
    if (!d)
        return 0;
    utf16_to_utf8(windowName, title, sizeof title);
    return (intptr_t)find_child(d, parent ? (Window)parent : DefaultRootWindow(d), (Window)childAfter, windowName ? title : NULL, 0);
}

typedef int (*EnumWindowsProc)(intptr_t hWnd, intptr_t lParam);

int EnumWindows(EnumWindowsProc proc, intptr_t lParam)
{
    Window root, up, *children = NULL;
    unsigned int n, i;
    Display *d = open_display();
    if (!d || !XQueryTree(d, DefaultRootWindow(d), &root, &up, &children, &n))
        return 0;
    for (i = 0; i < n && proc((intptr_t)children[i], lParam); i++)
        ;
    if (children)
        XFree(children);
    return 1;
}

int GetWindowTextLength(intptr_t hWnd)
{
    Display *d = open_display();
    char *name;
    int n;
    if (!d)
        return 0;
    name = window_name(d, (Window)hWnd);
    n = (int)strlen(name);
    free(name);
    return n;
}

int GetWindowText(intptr_t hWnd, char *text, int maxCount)
{
    Display *d = open_display();
    char *name;
    int n;
    if (!d || maxCount <= 0)
        return 0;
    name = window_name(d, (Window)hWnd);
    strncpy(text, name, (size_t)maxCount - 1);
    text[maxCount - 1] = 0;
    n = (int)strlen(text);
    free(name);
    return n;
}

int IsWindowVisible(intptr_t hWnd)
{
    XWindowAttributes a;
    Display *d = open_display();
    return d && XGetWindowAttributes(d, (Window)hWnd, &a) && a.map_state == IsViewable;
}

/* The window under the root that holds w (w itself if it is one), or 0. */
static Window top_level(Display *d, Window w)
{
    Window root, up, *children = NULL;
    unsigned int n;
    while (w && XQueryTree(d, w, &root, &up, &children, &n)) {
        if (children)
            XFree(children);
        if (up == root)
            return w;
        w = up;
    }
    return 0;
}

intptr_t SetParent(intptr_t child, intptr_t parent)
{
    Window root, up, *children = NULL, top;
    unsigned int n;
    Display *d = open_display();
    if (!d || !(top = top_level(d, (Window)child)) || !XQueryTree(d, top, &root, &up, &children, &n))
        return 0;
    if (children)
        XFree(children);
    XReparentWindow(d, top, parent ? (Window)parent : root, 0, 0);
    XSync(d, False);
    return (intptr_t)up;
}

int SetForegroundWindow(int hWnd)
{
    Window top;
    Display *d = open_display();
    if (!d || !(top = top_level(d, (Window)(unsigned int)hWnd)))
        return 0;
    XRaiseWindow(d, top);
    XSetInputFocus(d, top, RevertToParent, CurrentTime);
    XSync(d, False);
    return 1;
}
