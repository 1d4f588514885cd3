namespace TorvaZa.SolviTo.FTACore
{
    /// <summary>
    /// How far an activation request got. The manager's pages use the older names for a
    /// successful query.
    /// </summary>
    public enum eActReqSuccess
    {
        NotAttempted,
        FailedQuery,
        SucceededQuery,
        FailedAct,
        eSUCCESS = SucceededQuery,
        ActReqSuccess = SucceededQuery
    }
}
