/* Plain stand-in for the gdi32.dll functions that ComCtrlsNet (002) calls (ToolTipWindow's layered
   drawing): no device context or object is made, each call refuses (NULL / FALSE). */
#include <stdint.h>

void *CreateCompatibleDC(void *hDC) { return 0; }
void *SelectObject(void *hDC, void *hObject) { return 0; }
int DeleteObject(void *hObject) { return 0; }
int DeleteDC(void *hDC) { return 0; }
