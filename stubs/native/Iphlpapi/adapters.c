/* Plain stand-in for iphlpapi.dll's GetAdaptersInfo, which the activation manager uses to name the Ethernet
   host IDs. It answers ERROR_NOT_SUPPORTED (50), which the caller takes as "no adapter descriptions", so
   each Ethernet host ID keeps its generic description. */
int GetAdaptersInfo(void *adapterInfo, int *size)
{
    return 50;
}
