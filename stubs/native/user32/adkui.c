/* Plain stand-in for the user32.dll functions that the ADK UI core (004) calls beside SendMessage:
   ReportForm greys out the Close item of its system menu. There is no system menu here. */
#include <stdint.h>

void *GetSystemMenu(void *hWnd, int bRevert) { return 0; }
int SetMenuItemInfo(void *hMenu, uint32_t uItem, int fByPosition, void *lpmii) { return 0; }
