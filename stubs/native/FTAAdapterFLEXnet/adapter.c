/* Plain stand-in for FTAAdapterFLEXnet.dll, the activation manager's FlexNet adapter, which can't be had here.
   Like a licence DLL it refuses: no FlexNet version, no features, every borrow and return fails with FlexNet's
   "cannot connect to a licence server" status. Host IDs are read from this machine: the Ethernet addresses of
   /sys/class/net and the file-system ID of "/" as disk serial number; there is no dongle. */
#include <stdint.h>
#include <stdio.h>
#include <stdlib.h>
#include <string.h>
#include <dirent.h>
#include <sys/statvfs.h>

#define LM_SUCCESS 0
#define LM_CANTCONNECT (-15)
#define LM_CANTFINDETHER (-29)
#define LM_NODONGLE (-110)
#define BUFFER_TOO_SMALL (-5000)

static void refuse(int *statusContext, int *major, int *minor, int *system, uint16_t *errBuf, int errLen)
{
    static const char msg[] = "no licence server can be reached (stand-in)";
    int i;
    if (statusContext) *statusContext = 0;
    if (major) *major = LM_CANTCONNECT;
    if (minor) *minor = 0;
    if (system) *system = 0;
    for (i = 0; errBuf && i < errLen - 1 && msg[i]; i++)
        errBuf[i] = (uint16_t)msg[i];
    if (errBuf && errLen > 0)
        errBuf[i] = 0;
}

void GetFLEXnetVersion(int *major, int *minor, int *subMinor)
{
    *major = 0;
    *minor = 0;
    *subMinor = 0;
}

int BeginJob(void **job)
{
    *job = (void *)1;
    return 0;
}

int EndJob(void *job)
{
    return 0;
}

int Borrow(const uint16_t *feature, const uint16_t *version, const uint16_t *serialNumber, const uint16_t *dateString,
           int days, int hours, const uint16_t *flexPath,
           int *statusContext, int *major, int *minor, int *system, uint16_t *errBuf, int errLen)
{
    refuse(statusContext, major, minor, system, errBuf, errLen);
    return LM_CANTCONNECT;
}

int Return(const uint16_t *feature, const uint16_t *flexPath, const uint16_t *version, const uint16_t *serialNumber,
           int *statusContext, int *major, int *minor, int *system, uint16_t *errBuf, int errLen)
{
    refuse(statusContext, major, minor, system, errBuf, errLen);
    return LM_CANTCONNECT;
}

/* No features: an empty, NULL-terminated list. */
char **Flex_GetFeatureList(void *job, int searchAll)
{
    static char *none[1] = { NULL };
    return none;
}

int Flex_GetFeatureInfoEx(void *job, const char *feature, void **info, int *length)
{
    *info = NULL;
    *length = 0;
    return LM_CANTCONNECT;
}

int HostIDUSBDongle(void *job, char *out, int len)
{
    if (out && len > 0)
        out[0] = 0;
    return LM_NODONGLE;
}

/* Space-separated 12-digit addresses of the network interfaces, loopback and all-zero ones left out. */
int HostIDEthernet(void *job, char *out, int len)
{
    DIR *dir = opendir("/sys/class/net");
    struct dirent *entry;
    int used = 0;
    if (!out || len < 1)
        return BUFFER_TOO_SMALL;
    out[0] = 0;
    if (!dir)
        return LM_CANTFINDETHER;
    while ((entry = readdir(dir)) != NULL) {
        char path[512], mac[64], id[13];
        FILE *f;
        int i, j, zero = 1;
        if (entry->d_name[0] == '.' || strcmp(entry->d_name, "lo") == 0)
            continue;
        snprintf(path, sizeof path, "/sys/class/net/%s/address", entry->d_name);
        f = fopen(path, "r");
        if (!f)
            continue;
        if (!fgets(mac, sizeof mac, f)) {
            fclose(f);
            continue;
        }
        fclose(f);
        for (i = 0, j = 0; mac[i] && j < 12; i++) {
            if (mac[i] == ':' || mac[i] == '\n')
                continue;
            if (mac[i] != '0')
                zero = 0;
            id[j++] = mac[i];
        }
        id[j] = 0;
        if (j != 12 || zero)
            continue;
        if (used + 13 >= len)
            break;
        used += snprintf(out + used, len - used, "%s%s", used ? " " : "", id);
    }
    closedir(dir);
    return used ? LM_SUCCESS : LM_CANTFINDETHER;
}

int HostIDDisk(void *job, char *out, int len)
{
    struct statvfs st;
    if (!out || len < 26)
        return BUFFER_TOO_SMALL;
    if (statvfs("/", &st) != 0)
        st.f_fsid = 0;
    snprintf(out, len, "DISK_SERIAL_NUM=%08lx", (unsigned long)(st.f_fsid & 0xffffffffUL));
    return LM_SUCCESS;
}
