/* Plain stand-in for the user32.dll functions that ComCtrlsNet (002) and its callers (001) reach on
   Mono: GetDC(NULL) hands out a screen DC; the others return what a refusal or no-op returns (0, NULL,
   FALSE). No window is touched. */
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
void *GetDC(void *hWnd)
{
    void *(*openDisplay)(const char *) = fn("libX11.so.6", "XOpenDisplay");
    unsigned long (*rootWindow)(void *) = fn("libX11.so.6", "XDefaultRootWindow");
    int (*startup)(uintptr_t *, void *, void *) = fn("libgdiplus.so.0", "GdiplusStartup");
    int (*fromDrawable)(unsigned long, void *, void **) = fn("libgdiplus.so.0", "GdipCreateFromXDrawable_linux");
    struct { uint32_t version; void *callback; int suppressThread, suppressCodecs; } input = { 1, 0, 0, 0 };
    uintptr_t token;
    void *graphics = 0;
    if (hWnd || !openDisplay || !startup || !fromDrawable)
        return 0;
    if (!display)
        display = openDisplay(0);
    if (!display || startup(&token, &input, 0) || fromDrawable(rootWindow(display), display, &graphics))
        return 0;
    return graphics;
}
int ReleaseDC(void *hWnd, void *hDC)
{
    int (*deleteGraphics)(void *) = fn("libgdiplus.so.0", "GdipDeleteGraphics");
    return hDC && deleteGraphics && deleteGraphics(hDC) == 0;
}
int HideCaret(void *hWnd) { return 0; }
int ShowWindow(void *hWnd, short cmdShow) { return 0; }
/* Points are left unmapped. */
int MapWindowPoints(void *hWndFrom, void *hWndTo, void *pt, int cPoints) { return 0; }
int UpdateLayeredWindow(void *hwnd, void *hdcDst, void *pptDst, void *psize, void *hdcSrc,
    void *pprSrc, int crKey, void *pblend, int dwFlags) { return 0; }
