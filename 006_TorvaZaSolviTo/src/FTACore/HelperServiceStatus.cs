/*
 * Lists the states reported for the helper service; OK comes first, so it is the default value.
 */
namespace TorvaZa.SolviTo.FTACore
{
    public enum HelperServiceStatus
    {
        OK,
        NotRunning,
        MaybeNotRunning,
        Unreachable,
        WrongVersion
    }
}
