namespace TorvaZa.SolviTo.FTActivationBoost
{
    /// <summary>
    /// Result of a FileOp call, mapped to an error code by CommandProcessor.
    /// </summary>
    enum ReadStatus
    {
        Success,
        AccessDenied,
        Failure,
        Invalid,
        TooLong,
        MaxFileLengthExceeded,
        NotFound
    }
}
