/*
 * Host ID kinds; Unknown marks an unparsed type, and Update never copies it.
 */
namespace TorvaZa.SolviTo.FTACore
{
    public enum HostIDType
    {
        Unknown,
        Ethernet,
        DiskVSN,
        USBDongle,
        AllNodes,
        AllBackplanes
    }
}
