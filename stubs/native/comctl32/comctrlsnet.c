/* Plain stand-in for the comctl32.dll functions that ComCtrlsNet (002) declares: no image list is
   made and no control class is registered; each call refuses (NULL / 0 / FALSE). */
#include <stdint.h>

void *ImageList_Create(int cx, int cy, uint32_t flags, int cInitial, int cGrow) { return 0; }
int ImageList_Destroy(void *himl) { return 0; }
int ImageList_GetImageCount(void *himl) { return 0; }
int InitCommonControlsEx(void *icc) { return 0; }
