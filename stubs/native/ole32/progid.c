/* Stand-in for ole32!CLSIDFromProgID and CLSIDFromProgIDEx. There is no COM class registry here: the class of a
   ProgId is found by the managed side among the loaded assemblies (a class whose ProgId attribute fits), so this
   lookup answers every non-empty ProgId with S_OK and GUID_NULL, and refuses an empty one with CO_E_CLASSSTRING. */
#include <stdint.h>
#include <string.h>

typedef int32_t HRESULT;
typedef struct { uint32_t d1; uint16_t d2, d3; uint8_t d4[8]; } GUID;
#define S_OK 0
#define CO_E_CLASSSTRING ((HRESULT)0x800401F3)

HRESULT CLSIDFromProgID(const uint16_t *progId, GUID *clsid)
{
	if (progId == 0 || progId[0] == 0 || clsid == 0)
		return CO_E_CLASSSTRING;
	memset(clsid, 0, sizeof(GUID));
	return S_OK;
}

HRESULT CLSIDFromProgIDEx(const uint16_t *progId, GUID *clsid)
{
	return CLSIDFromProgID(progId, clsid);
}
