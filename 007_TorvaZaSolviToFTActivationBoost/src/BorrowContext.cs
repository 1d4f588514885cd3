namespace TorvaZa.SolviTo.FTActivationBoost
{
    /// <summary>
    /// Whose borrow a BorrowInfo describes.
    /// </summary>
    public enum BorrowContext
    {
        Unknown,
        User,
        System,
        Shared
    }
}
