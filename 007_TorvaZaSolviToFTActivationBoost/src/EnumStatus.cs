namespace TorvaZa.SolviTo.FTActivationBoost
{
    /// <summary>
    /// Result of a FileOp call, mapped to an error code by CommandProcessor.
    /// </summary>
    enum EnumStatus
    {
        Success,
        AccessDenied,
        Invalid,
        TooLong,
        NotFound,
        Failure
    }
}
