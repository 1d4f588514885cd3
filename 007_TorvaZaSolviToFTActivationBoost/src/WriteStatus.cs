namespace TorvaZa.SolviTo.FTActivationBoost
{
    /// <summary>
    /// Result of a FileOp call, mapped to an error code by CommandProcessor.
    /// </summary>
    enum WriteStatus
    {
        Success,
        AccessDenied,
        DoesntExistAndCantCreate,
        Failure,
        Invalid,
        NotAbsolute,
        TooLong,
        MaxFileLengthExceeded
    }
}
