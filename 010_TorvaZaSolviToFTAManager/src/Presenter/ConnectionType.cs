namespace TorvaZa.SolviTo.FTAManager.Presenter
{
    /// <summary>
    /// Where the Internet is reached from for a rehost.
    /// </summary>
    public enum ConnectionType
    {
        InternetOnThisComputer,
        InternetOnAnotherComputer,
        NoInternet
    }
}
