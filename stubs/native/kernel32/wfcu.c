/* Stand-in for the kernel32 calls of the firewall utility (020): the Windows version it reports and checks against
   comes from the environment variable KERNEL32_STANDIN_VERSION "major.minor.servicepack[.producttype]" (default
   "6.1.1.1", a workstation of version 6.1 with service pack 1); WOW64 file-system redirection is a no-op. */
#include <errno.h>
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>

typedef struct {
	uint32_t dwOSVersionInfoSize, dwMajorVersion, dwMinorVersion, dwBuildNumber, dwPlatformId;
	char szCSDVersion[128];
	uint16_t wServicePackMajor, wServicePackMinor, wSuiteMask;
	uint8_t wProductType, wReserved;
} OSVERSIONINFOEXA;

#define VER_MINORVERSION 0x1
#define VER_MAJORVERSION 0x2
#define VER_SERVICEPACKMINOR 0x10
#define VER_SERVICEPACKMAJOR 0x20
#define VER_PRODUCT_TYPE 0x80
#define ERROR_OLD_WIN_VERSION 1150

static void standin_version(unsigned v[4])
{
	const char *s = getenv("KERNEL32_STANDIN_VERSION");
	v[0] = 6; v[1] = 1; v[2] = 1; v[3] = 1;
	if (s && *s)
		sscanf(s, "%u.%u.%u.%u", &v[0], &v[1], &v[2], &v[3]);
}

int GetVersionExA(OSVERSIONINFOEXA *osv)
{
	unsigned v[4];
	standin_version(v);
	osv->dwMajorVersion = v[0];
	osv->dwMinorVersion = v[1];
	osv->dwBuildNumber = 7600 + v[2];
	osv->dwPlatformId = 2;
	memset(osv->szCSDVersion, 0, sizeof osv->szCSDVersion);
	if (v[2])
		snprintf(osv->szCSDVersion, sizeof osv->szCSDVersion, "Service Pack %u", v[2]);
	if (osv->dwOSVersionInfoSize >= sizeof(OSVERSIONINFOEXA)) {
		osv->wServicePackMajor = (uint16_t)v[2];
		osv->wServicePackMinor = 0;
		osv->wSuiteMask = 0;
		osv->wProductType = (uint8_t)v[3];
	}
	return 1;
}

/* Three bits of condition for each type bit, at three times the bit's index. */
uint64_t VerSetConditionMask(uint64_t mask, uint32_t typeMask, uint8_t condition)
{
	int i;
	for (i = 0; i < 8; i++)
		if (typeMask & (1u << i))
			mask |= (uint64_t)(condition & 7) << (i * 3);
	return mask;
}

static unsigned condition_of(uint64_t mask, uint32_t bit)
{
	int i = 0;
	while (!(bit & 1)) { bit >>= 1; i++; }
	return (unsigned)(mask >> (i * 3)) & 7;
}

static int holds(unsigned cond, int cmp)
{
	switch (cond) {
	case 1: return cmp == 0;   /* equal */
	case 2: return cmp > 0;    /* greater */
	case 3: return cmp >= 0;   /* greater or equal */
	case 4: return cmp < 0;    /* less */
	case 5: return cmp <= 0;   /* less or equal */
	}
	return 0;
}

/* Major, minor and service pack are compared in that order, the first that differs deciding, under the
   condition of the highest of them that is tested; the product type must meet its own condition. */
int VerifyVersionInfoA(OSVERSIONINFOEXA *osv, uint32_t typeMask, uint64_t conditionMask)
{
	unsigned v[4];
	static const uint32_t bits[4] = { VER_MAJORVERSION, VER_MINORVERSION, VER_SERVICEPACKMAJOR, VER_SERVICEPACKMINOR };
	unsigned want[4];
	unsigned have[4];
	int i, cmp = 0, tested = 0;
	unsigned cond = 0;

	standin_version(v);
	have[0] = v[0]; have[1] = v[1]; have[2] = v[2]; have[3] = 0;
	want[0] = osv->dwMajorVersion; want[1] = osv->dwMinorVersion;
	want[2] = osv->wServicePackMajor; want[3] = osv->wServicePackMinor;
	for (i = 0; i < 4; i++) {
		if (!(typeMask & bits[i]))
			continue;
		if (!tested)
			cond = condition_of(conditionMask, bits[i]);
		tested = 1;
		if (cmp == 0 && have[i] != want[i])
			cmp = have[i] > want[i] ? 1 : -1;
	}
	if (tested && !holds(cond, cmp)) {
		errno = ERROR_OLD_WIN_VERSION;
		return 0;
	}
	if ((typeMask & VER_PRODUCT_TYPE) &&
	    !holds(condition_of(conditionMask, VER_PRODUCT_TYPE), (int)v[3] - (int)osv->wProductType)) {
		errno = ERROR_OLD_WIN_VERSION;
		return 0;
	}
	return 1;
}

int Wow64DisableWow64FsRedirection(void **oldValue)
{
	if (oldValue)
		*oldValue = (void *)1;
	return 1;
}

int Wow64RevertWow64FsRedirection(void *oldValue)
{
	return 1;
}
