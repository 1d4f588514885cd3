namespace TorvaZa.SolviTo.FTAManager.Presenter
{
    using System;

    public partial class ListPresentationModel<TItem, TSortOrder>
    {
        /// <summary>
        /// The first listed item that matches is updated in place and counts as touched; with no
        /// match the item is inserted before the first listed item it comes before in the sort
        /// order, or at the end.
        /// </summary>
        public void UpdateWithPredicate(TItem item, Predicate<TItem> match)
        {
            int index = this.items.FindIndex(match);
            if (index >= 0)
            {
                this.untouchedItems.Remove(this.items[index]);
                this.control.UpdateAtIndex(index, item);
                return;
            }

            int insertAt = this.items.FindIndex(delegate(TItem listed) { return item.ComesBefore(listed, this.sortOrder); });
            if (insertAt < 0)
            {
                insertAt = this.items.Count;
            }
            this.items.Insert(insertAt, item);
            this.control.InsertAtIndex(insertAt, item);
        }
    }
}
