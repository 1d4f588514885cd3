namespace TorvaZa.SolviTo
{
    /// <summary>
    /// An item that can say whether it sorts before another in a given order.
    /// </summary>
    public interface ICustomSort<TItem, TSortOrder>
    {
        bool ComesBefore(TItem item, TSortOrder sortOrder);
    }
}
