/* Plain stand-in for shell32's known-folder lookup (SHGetKnownFolderPath), used by FTACommon's PathElementLocal.Default.
   Public Documents (the only folder asked for) is /usr/share/Documents here, beside Mono's common application data
   (/usr/share); any other folder is refused with E_INVALIDARG. The string is malloc'ed, which Mono frees. */
#include <stdint.h>
#include <stdlib.h>
#include <string.h>

#define S_OK 0
#define E_INVALIDARG ((int32_t)0x80070057)

/* {ED4824AF-DCE4-45A8-81E2-FC7965083634} as laid out in memory */
static const unsigned char FOLDERID_PublicDocuments[16] = {
    0xAF, 0x24, 0x48, 0xED, 0xE4, 0xDC, 0xA8, 0x45, 0x81, 0xE2, 0xFC, 0x79, 0x65, 0x08, 0x36, 0x34 };

int32_t SHGetKnownFolderPath(const unsigned char *rfid, uint32_t flags, void *token, uint16_t **path)
{
    static const char folder[] = "/usr/share/Documents";
    size_t i, n = sizeof(folder);
    uint16_t *result;
    if (path == NULL)
        return E_INVALIDARG;
    *path = NULL;
    if (rfid == NULL || memcmp(rfid, FOLDERID_PublicDocuments, 16) != 0)
        return E_INVALIDARG;
    result = (uint16_t *)malloc(n * sizeof(uint16_t));
    if (result == NULL)
        return E_INVALIDARG;
    for (i = 0; i < n; i++)
        result[i] = (uint16_t)folder[i];
    *path = result;
    return S_OK;
}
