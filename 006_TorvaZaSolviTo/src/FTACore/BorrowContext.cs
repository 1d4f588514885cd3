namespace TorvaZa.SolviTo.FTACore
{
    /// <summary>
    /// Whose borrow a borrowed feature is: the user's, the system's or shared by both.
    /// </summary>
    public enum BorrowContext
    {
        Unknown,
        User,
        System,
        Shared
    }
}
