/* Plain stand-in for the user32.dll functions that ComCtrlsNet (002) and its callers (001) reach on
   Mono: GetDC(NULL) hands out a screen DC and ShowWindow shows or hides a window on the X display; the
   others return what a refusal or no-op returns (0, NULL, FALSE). */
#include <stdint.h>
#include <dlfcn.h>

/* All SendMessage overloads of ComCtrlsNet.User32 bind this one export: no message is answered. */
intptr_t SendMessage(void *hWnd, uint32_t msg, intptr_t wParam, intptr_t lParam) { return 0; }
/* The screen DC is what Mono's drawing library (libgdiplus) takes as an HDC in Graphics.FromHdc: its
   graphics on the X root window, as Mono's Graphics.FromHwnd(IntPtr.Zero) makes it (libgdiplus started
   first, which it does once). The display stays open for graphics made from a DC. A window's DC is not
   handed out. */
static void *display;
static void *fn(const char *lib, const char *name)
{
    void *h = dlopen(lib, RTLD_LAZY);
    return h ? dlsym(h, name) : 0;
}
static void *x_display(void)
{
    void *(*openDisplay)(const char *) = fn("libX11.so.6", "XOpenDisplay");
    if (!display && openDisplay)
        display = openDisplay(0);
    return display;
}
void *GetDC(void *hWnd)
{
    unsigned long (*rootWindow)(void *) = fn("libX11.so.6", "XDefaultRootWindow");
    int (*startup)(uintptr_t *, void *, void *) = fn("libgdiplus.so.0", "GdiplusStartup");
    int (*fromDrawable)(unsigned long, void *, void **) = fn("libgdiplus.so.0", "GdipCreateFromXDrawable_linux");
    struct { uint32_t version; void *callback; int suppressThread, suppressCodecs; } input = { 1, 0, 0, 0 };
    uintptr_t token;
    void *graphics = 0;
    if (hWnd || !startup || !fromDrawable || !x_display())
        return 0;
    if (startup(&token, &input, 0) || fromDrawable(rootWindow(display), display, &graphics))
        return 0;
    return graphics;
}
int ReleaseDC(void *hWnd, void *hDC)
{
    int (*deleteGraphics)(void *) = fn("libgdiplus.so.0", "GdipDeleteGraphics");
    return hDC && deleteGraphics && deleteGraphics(hDC) == 0;
}
int HideCaret(void *hWnd) { return 0; }
/* Mono's handle is the client window inside the window's frame: SW_HIDE (0) unmaps the frame, any other
   command maps both (without activation). Answers 0, as for a window that was hidden. */
int ShowWindow(void *hWnd, short cmdShow)
{
    int (*queryTree)(void *, unsigned long, unsigned long *, unsigned long *, unsigned long **, unsigned int *) =
        fn("libX11.so.6", "XQueryTree");
    int (*map)(void *, unsigned long) = fn("libX11.so.6", cmdShow ? "XMapWindow" : "XUnmapWindow");
    int (*sync)(void *, int) = fn("libX11.so.6", "XSync");
    int (*xfree)(void *) = fn("libX11.so.6", "XFree");
    unsigned long root, frame, *children = 0;
    unsigned int count;
    if (!hWnd || !queryTree || !x_display() || !queryTree(display, (unsigned long)hWnd, &root, &frame, &children, &count))
        return 0;
    if (children)
        xfree(children);
    if (cmdShow)
        map(display, (unsigned long)hWnd);
    map(display, frame);
    sync(display, 0);
    return 0;
}
/* Points are left unmapped. */
int MapWindowPoints(void *hWndFrom, void *hWndTo, void *pt, int cPoints) { return 0; }
int UpdateLayeredWindow(void *hwnd, void *hdcDst, void *pptDst, void *psize, void *hdcSrc,
    void *pprSrc, int crKey, void *pblend, int dwFlags) { return 0; }
