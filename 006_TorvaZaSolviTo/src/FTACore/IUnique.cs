namespace TorvaZa.SolviTo
{
    /// <summary>
    /// An item that a list keeps once: a duplicate updates the stored item.
    /// </summary>
    public interface IUnique<T>
    {
        bool IsDuplicateOf(T other);
        void Update(T other);
    }
}
