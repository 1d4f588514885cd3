namespace TorvaZa.SolviTo.FTAManager.Presenter
{
    internal delegate void NotificationHandler(object sender, NotificationEventArgs e);
}
