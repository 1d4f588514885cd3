namespace TorvaZa.SolviTo.FTACore
{
    /// <summary>
    /// Kind of licence an activation request is for. The manager's pages use the older member
    /// names, which stand for the same values.
    /// </summary>
    public enum eLicenseType
    {
        Unknown,
        NodeLocked,
        Concurrent,
        unknown = Unknown,
        eLicenseType_Unknown = Unknown,
        network = Concurrent,
        eLicenseType_Counted = Concurrent
    }
}
