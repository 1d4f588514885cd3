/* Plain stand-in for the licence client RSsim32.dll (Flex_CheckOutLicenseNET, Flex_CheckInLicense) that
   ELDENIA.Flex.LM calls. The licence client can't be had here: every checkout is refused with
   FLEX_NO_FEATURE (12, "feature not in license file") and no job handle; check-in does nothing. */
#include <stdint.h>

int Flex_CheckOutLicenseNET(void **hJobs, const char *feature, const char *version, int *serial, int lockNew,
                            void *callback, int *licenseType, int suppressFinder, int systemType)
{
    if (hJobs) *hJobs = 0;
    if (serial) *serial = 0;
    if (licenseType) *licenseType = 0;
    return 12;
}

void Flex_CheckInLicense(void *hJob, const char *feature, int keepConnection)
{
}
