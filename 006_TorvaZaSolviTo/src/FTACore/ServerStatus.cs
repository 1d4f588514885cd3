/*
 * Server states returned by GetServerStatus; Unknown comes first, so it is the default.
 */
namespace TorvaZa.SolviTo.FTACore
{
    public enum ServerStatus
    {
        Unknown,
        Running,
        Stopped
    }
}
