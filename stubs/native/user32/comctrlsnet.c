/* Plain stand-in for the user32.dll functions that ComCtrlsNet (002) and its callers (001) reach on
   Mono: each returns what a refusal or no-op returns (0, NULL, FALSE). No window is touched. */
#include <stdint.h>

/* All SendMessage overloads of ComCtrlsNet.User32 bind this one export: no message is answered. */
intptr_t SendMessage(void *hWnd, uint32_t msg, intptr_t wParam, intptr_t lParam) { return 0; }
/* No device context is handed out. */
void *GetDC(void *hWnd) { return 0; }
int ReleaseDC(void *hWnd, void *hDC) { return 0; }
int HideCaret(void *hWnd) { return 0; }
int ShowWindow(void *hWnd, short cmdShow) { return 0; }
/* Points are left unmapped. */
int MapWindowPoints(void *hWndFrom, void *hWndTo, void *pt, int cPoints) { return 0; }
int UpdateLayeredWindow(void *hwnd, void *hdcDst, void *pptDst, void *psize, void *hdcSrc,
    void *pprSrc, int crKey, void *pblend, int dwFlags) { return 0; }
