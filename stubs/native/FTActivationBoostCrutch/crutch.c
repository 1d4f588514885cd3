/* Plain stand-in for FTActivationBoostCrutch.dll, the helper's FlexNet borrow/return DLL, which can't be had
   here. Like a licence DLL it always refuses: borrow and return fail with FlexNet's "cannot find licence"
   status (-1) and a message in the caller's buffer, there is no disk host ID and no borrowed licence. */
#include <stdint.h>
#include <stddef.h>

#define REFUSED (-1)

static void refuse(int *statusContext, int *major, int *minor, int *system, uint16_t *errBuf, int errLen)
{
    static const char msg[] = "licence borrowing is not available (stand-in)";
    int i;
    if (statusContext) *statusContext = 0;
    if (major) *major = REFUSED;
    if (minor) *minor = 0;
    if (system) *system = 0;
    for (i = 0; errBuf && i < errLen - 1 && msg[i]; i++)
        errBuf[i] = (uint16_t)msg[i];
    if (errBuf && errLen > 0)
        errBuf[i] = 0;
}

int Borrow(const uint16_t *feature, const uint16_t *version, const uint16_t *serialNumber, const uint16_t *userName,
           const uint16_t *dateString, int days, int hours, const uint16_t *flexPath,
           int *statusContext, int *major, int *minor, int *system, uint16_t *errBuf, int errLen)
{
    refuse(statusContext, major, minor, system, errBuf, errLen);
    return REFUSED;
}

int Return(const uint16_t *feature, const uint16_t *flexPath, const uint16_t *version, const uint16_t *serialNumber,
           const uint16_t *userName, int *statusContext, int *major, int *minor, int *system, uint16_t *errBuf, int errLen)
{
    refuse(statusContext, major, minor, system, errBuf, errLen);
    return REFUSED;
}

int HostIDDisk(char *diskIDs, int strLength)
{
    if (diskIDs && strLength > 0)
        diskIDs[0] = 0;
    return REFUSED;
}

int GetBorrowedLicenseBegin(void **job)
{
    if (job) *job = NULL;
    return REFUSED;
}

int GetBorrowedLicenseNext(void *job, void **borrowStat, uint16_t *featureBuf, int featureBufLength, int64_t *startTime, int64_t *endTime)
{
    if (borrowStat) *borrowStat = NULL;
    return REFUSED;
}

int GetBorrowedLicenseEnd(void *job)
{
    return 0;
}
