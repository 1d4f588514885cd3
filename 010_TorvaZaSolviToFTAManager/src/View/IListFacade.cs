namespace TorvaZa.SolviTo.FTAManager.View
{
    /// <summary>
    /// A list control seen as rows of items, kept in step by ListPresentationModel.
    /// </summary>
    public interface IListFacade<TItem>
    {
        void InsertAtIndex(int index, TItem item);
        void UpdateAtIndex(int index, TItem item);
        void RemoveAtIndex(int index);
        void Clear();
    }
}
