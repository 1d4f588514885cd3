namespace TorvaZa.SolviTo.FTAManager.Presenter
{
    public enum RehostResultCode
    {
        Success,
        FailAndRetry,
        FailButContinue
    }
}
