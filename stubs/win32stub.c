/*
 * Stand-in for the Windows desktop DLLs (user32.dll, kernel32.dll) on X11.
 *
 * GifCapture and CGDIDraw call these functions through DllImport / Declare under their Windows
 * names. Built as libuser32.so and libkernel32.so beside GifCapture.exe, this file does their
 * work on the X display named by $DISPLAY: windows are the root window's children, the
 * Print Screen hotkeys are key grabs on the root window, and a pressed hotkey reaches the
 * registered window as WM_HOTKEY through Mono's own posted-message ClientMessage.
 * Only the functions the project calls are here.
 */
#include <X11/Xlib.h>
#include <X11/Xutil.h>
#include <X11/keysym.h>
#include <pthread.h>
#include <poll.h>
#include <stdint.h>
#include <stdlib.h>
#include <string.h>
#include <strings.h>

typedef int BOOL;
typedef struct { int32_t left, top, right, bottom; } RECT;
typedef struct { int32_t x, y; } POINT;
typedef BOOL (*WNDENUMPROC)(void *hwnd, intptr_t lparam);

#define WM_HOTKEY 0x0312
#define WS_VISIBLE 0x10000000
#define GWL_STYLE (-16)
#define MOD_ALT 1
#define MOD_CONTROL 2
#define MOD_SHIFT 4
#define MOD_WIN 8
#define MAX_HOTKEYS 64
#define MAX_ATOMS 256
#define ATOM_BASE 0xC000

static pthread_mutex_t lock = PTHREAD_MUTEX_INITIALIZER;
static Display *dpy;
static int x_error;

static int record_error(Display *d, XErrorEvent *e) { (void)d; x_error = e->error_code; return 0; }

/* Opens this stand-in's own connection once. Every caller holds the lock. */
static Display *display(void)
{
    if (!dpy) dpy = XOpenDisplay(NULL);
    return dpy;
}

/* Runs between begin() and end() with X errors recorded instead of ending the process. */
static int (*saved_handler)(Display *, XErrorEvent *);
static void begin(void) { pthread_mutex_lock(&lock); x_error = 0; saved_handler = XSetErrorHandler(record_error); }
static int end(void)
{
    int failed;
    if (dpy) XSync(dpy, False);
    failed = x_error != 0;
    XSetErrorHandler(saved_handler);
    pthread_mutex_unlock(&lock);
    return failed;
}

/* The child of the root window that holds w (the top-level window), or w for the root itself. */
static Window top_level(Window w)
{
    Window root, parent, *children;
    unsigned int n;
    while (w && XQueryTree(dpy, w, &root, &parent, &children, &n)) {
        if (children) XFree(children);
        if (parent == root || parent == None) return w;
        w = parent;
    }
    return w;
}

/* ---------------------------------------------------------------- windows (user32) */

void *GetDesktopWindow(void)
{
    Window root = 0;
    begin();
    if (display()) root = DefaultRootWindow(dpy);
    end();
    return (void *)root;
}

BOOL GetWindowRect(void *hwnd, RECT *rect)
{
    XWindowAttributes a;
    Window child;
    int x = 0, y = 0;
    BOOL ok = 0;
    begin();
    if (display() && XGetWindowAttributes(dpy, (Window)hwnd, &a)
        && XTranslateCoordinates(dpy, (Window)hwnd, DefaultRootWindow(dpy), 0, 0, &x, &y, &child)) {
        rect->left = x;
        rect->top = y;
        rect->right = x + a.width;
        rect->bottom = y + a.height;
        ok = 1;
    }
    return end() ? 0 : ok;
}

/* Only GWL_STYLE is asked for; a mapped (viewable) window has WS_VISIBLE. */
int32_t GetWindowLongA(void *hwnd, int32_t index)
{
    XWindowAttributes a;
    int32_t style = 0;
    begin();
    if (index == GWL_STYLE && display() && XGetWindowAttributes(dpy, (Window)hwnd, &a)
        && a.map_state == IsViewable)
        style = WS_VISIBLE;
    return end() ? 0 : style;
}

/* Top-level windows from front to back: XQueryTree lists them back to front. */
BOOL EnumWindows(WNDENUMPROC proc, intptr_t lparam)
{
    Window root, parent, *children = NULL;
    unsigned int n = 0;
    Window *copy = NULL;
    begin();
    if (display() && XQueryTree(dpy, DefaultRootWindow(dpy), &root, &parent, &children, &n) && n) {
        copy = malloc(n * sizeof(Window));
        memcpy(copy, children, n * sizeof(Window));
    }
    if (children) XFree(children);
    end();
    /* The callback runs outside the lock, since it calls back into this file. */
    for (unsigned int i = n; copy && i > 0; i--)
        if (!proc((void *)copy[i - 1], lparam)) break;
    free(copy);
    return 1;
}

void *GetForegroundWindow(void)
{
    Window focus = 0;
    int revert;
    begin();
    if (display()) {
        XGetInputFocus(dpy, &focus, &revert);
        focus = (focus == None || focus == PointerRoot) ? 0 : top_level(focus);
    }
    return end() ? 0 : (void *)focus;
}

void *WindowFromPoint(POINT pt)
{
    Window child = 0;
    int x, y;
    begin();
    if (display()) {
        Window root = DefaultRootWindow(dpy);
        XTranslateCoordinates(dpy, root, root, pt.x, pt.y, &x, &y, &child);
        if (!child) child = root;
    }
    end();
    return (void *)child;
}

/* GA_ROOT (2): the top-level window that holds hwnd. */
void *GetAncestor(void *hwnd, unsigned int flags)
{
    Window w = (Window)hwnd;
    begin();
    if (flags == 2 && display()) w = top_level(w);
    end();
    return (void *)w;
}

/* Repaints the window and everything over it (the whole screen for 0 or the root) by mapping
 * and removing a cover window, so every window beneath is sent Expose. */
BOOL RedrawWindow(void *hwnd, void *update, void *region, unsigned int flags)
{
    (void)update; (void)region; (void)flags;
    begin();
    if (display()) {
        Window root = DefaultRootWindow(dpy), w = (Window)hwnd, child;
        XWindowAttributes a;
        int x = 0, y = 0;
        if (!w) w = root;
        if (XGetWindowAttributes(dpy, w, &a) && XTranslateCoordinates(dpy, w, root, 0, 0, &x, &y, &child)
            && a.width > 0 && a.height > 0) {
            XSetWindowAttributes set;
            set.override_redirect = True;
            set.background_pixmap = None;
            Window cover = XCreateWindow(dpy, root, x, y, a.width, a.height, 0, CopyFromParent, InputOutput,
                                         CopyFromParent, CWOverrideRedirect | CWBackPixmap, &set);
            XMapRaised(dpy, cover);
            XDestroyWindow(dpy, cover);
        }
    }
    return !end();
}

BOOL UpdateWindow(void *hwnd)
{
    (void)hwnd;
    begin();
    if (display()) XFlush(dpy);
    end();
    return 1;
}

/* ---------------------------------------------------------------- atoms (kernel32) */

static struct { char *name; int refs; } atoms[MAX_ATOMS];

/* An ATOM is 16 bits; it is returned zero-extended, since callers may read 32. */
uint32_t GlobalAddAtomA(const char *name)
{
    int i, free_slot = -1;
    uint32_t atom = 0;
    if (!name || !*name) return 0;
    pthread_mutex_lock(&lock);
    for (i = 0; i < MAX_ATOMS; i++) {
        if (atoms[i].name && strcasecmp(atoms[i].name, name) == 0) { atoms[i].refs++; atom = ATOM_BASE + i; break; }
        if (!atoms[i].name && free_slot < 0) free_slot = i;
    }
    if (!atom && free_slot >= 0) {
        atoms[free_slot].name = strdup(name);
        atoms[free_slot].refs = 1;
        atom = ATOM_BASE + free_slot;
    }
    pthread_mutex_unlock(&lock);
    return atom;
}

/* Returns 0 on success and the atom itself when there is no such atom, as Windows does. */
uint32_t GlobalDeleteAtom(uint32_t atom)
{
    int i = (int)atom - ATOM_BASE;
    if (atom < ATOM_BASE || i >= MAX_ATOMS) return atom;
    pthread_mutex_lock(&lock);
    if (!atoms[i].name) { pthread_mutex_unlock(&lock); return atom; }
    if (--atoms[i].refs == 0) { free(atoms[i].name); atoms[i].name = NULL; }
    pthread_mutex_unlock(&lock);
    return 0;
}

/* ---------------------------------------------------------------- hotkeys (user32) */

static struct { Window target; int id; KeyCode key; unsigned int mods; } hotkeys[MAX_HOTKEYS];
static int hotkey_count;
static pthread_t listener;
static int listening;

/* The lock keys must not stop a hotkey, so each is grabbed with every Caps/Num Lock state. */
static const unsigned int lock_states[] = { 0, LockMask, Mod2Mask, LockMask | Mod2Mask };

static void grab(KeyCode key, unsigned int mods, int on)
{
    Window root = DefaultRootWindow(dpy);
    for (int i = 0; i < 4; i++) {
        if (on) XGrabKey(dpy, key, mods | lock_states[i], root, False, GrabModeAsync, GrabModeAsync);
        else XUngrabKey(dpy, key, mods | lock_states[i], root);
    }
}

/* Posts WM_HOTKEY the way Mono's PostMessage does: a ClientMessage of type _SWF_PostMessageAtom
 * carrying {hwnd, message, wParam, lParam}, which Mono's message loop hands to the window. */
static void post_hotkey(Window target, int id)
{
    XEvent ev;
    memset(&ev, 0, sizeof ev);
    ev.xclient.type = ClientMessage;
    ev.xclient.window = target;
    ev.xclient.message_type = XInternAtom(dpy, "_SWF_PostMessageAtom", False);
    ev.xclient.format = 32;
    ev.xclient.data.l[0] = (long)target;
    ev.xclient.data.l[1] = WM_HOTKEY;
    ev.xclient.data.l[2] = id;
    ev.xclient.data.l[3] = 0;
    XSendEvent(dpy, target, False, NoEventMask, &ev);
    XFlush(dpy);
}

static void *listen_keys(void *unused)
{
    (void)unused;
    struct pollfd fd = { ConnectionNumber(dpy), POLLIN, 0 };
    for (;;) {
        poll(&fd, 1, 100);
        begin();
        while (XPending(dpy)) {
            XEvent ev;
            XNextEvent(dpy, &ev);
            if (ev.type != KeyPress) continue;
            unsigned int mods = ev.xkey.state & (ShiftMask | ControlMask | Mod1Mask | Mod4Mask);
            for (int i = 0; i < hotkey_count; i++)
                if (hotkeys[i].key == ev.xkey.keycode && hotkeys[i].mods == mods)
                    post_hotkey(hotkeys[i].target, hotkeys[i].id);
        }
        end();
    }
    return NULL;
}

/* Returns 0 when the key cannot be had, also when another client (a second running copy)
 * already holds that combination. */
BOOL RegisterHotKey(void *hwnd, int32_t id, uint32_t modifiers, uint32_t vk)
{
    /* The program registers Print Screen (VK_SNAPSHOT) only. */
    KeySym sym = vk == 0x2C ? XK_Print : NoSymbol;
    unsigned int mods = (modifiers & MOD_ALT ? Mod1Mask : 0) | (modifiers & MOD_CONTROL ? ControlMask : 0)
                      | (modifiers & MOD_SHIFT ? ShiftMask : 0) | (modifiers & MOD_WIN ? Mod4Mask : 0);
    BOOL ok = 0;
    begin();
    if (display() && sym != NoSymbol && hotkey_count < MAX_HOTKEYS) {
        KeyCode key = XKeysymToKeycode(dpy, sym);
        int taken = 0;
        for (int i = 0; i < hotkey_count; i++)
            if (hotkeys[i].key == key && hotkeys[i].mods == mods) taken = 1;
        if (key && !taken) {
            grab(key, mods, 1);
            XSync(dpy, False);
            if (x_error) {
                grab(key, mods, 0);
            } else {
                hotkeys[hotkey_count].target = (Window)hwnd;
                hotkeys[hotkey_count].id = id;
                hotkeys[hotkey_count].key = key;
                hotkeys[hotkey_count].mods = mods;
                hotkey_count++;
                ok = 1;
                if (!listening) listening = pthread_create(&listener, NULL, listen_keys, NULL) == 0;
            }
        }
    }
    end();
    return ok;
}

BOOL UnregisterHotKey(void *hwnd, int32_t id)
{
    BOOL ok = 0;
    begin();
    for (int i = 0; dpy && i < hotkey_count; i++) {
        if (hotkeys[i].target == (Window)hwnd && hotkeys[i].id == id) {
            grab(hotkeys[i].key, hotkeys[i].mods, 0);
            hotkeys[i] = hotkeys[--hotkey_count];
            ok = 1;
            break;
        }
    }
    end();
    return ok;
}
