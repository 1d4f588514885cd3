namespace TorvaZa.SolviTo.FTActivationBoost
{
    /// <summary>
    /// Result of a FileOp call, mapped to an error code by CommandProcessor.
    /// </summary>
    enum DeleteRenameStatus
    {
        Success,
        AccessDenied,
        InUse,
        Invalid,
        NotFound,
        TooLong
    }
}
