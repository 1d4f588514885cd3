/*
 * Keeps a list of items in step, index for index, with a list control. A refresh pass calls
 * BeginUpdates, then Update for each current item, then EndUpdates. EndUpdates deletes from both
 * lists every item still left in the snapshot that BeginUpdates took.
 */
using TorvaZa.SolviTo.FTACommon;

namespace TorvaZa.SolviTo.FTAManager.Presenter
{
    using System;
    using System.Collections.Generic;

    using TorvaZa.SolviTo.FTAManager.View;

    public partial class ListPresentationModel<TItem, TSortOrder>
        where TItem : class, ICustomSort<TItem, TSortOrder>
        where TSortOrder : struct
    {
        private readonly List<TItem> items = new List<TItem>();
        /// <summary>
        /// Snapshot taken by BeginUpdates; any item still here when EndUpdates runs is removed.
        /// </summary>
        private readonly List<TItem> untouchedItems = new List<TItem>();
        private readonly IListFacade<TItem> control;
        private TSortOrder sortOrder;

        public ListPresentationModel(IListFacade<TItem> control, TSortOrder defaultSortOrder)
        {
            this.control = control;
            this.sortOrder = defaultSortOrder;
        }

        public void Clear()
        {
            this.items.Clear();
            this.control.Clear();
        }

        public void BeginUpdates()
        {
            this.untouchedItems.Clear();
            // The snapshot copies the item references, so later changes to items leave it as it
            // was.
            this.untouchedItems.AddRange(this.items);
        }

        public void Update(TItem item)
        {
            this.UpdateWithPredicate(item, item.Equals);
        }

        public void EndUpdates()
        {
            // Remove all the items that were not touched
            foreach (TItem item in this.untouchedItems)
            {
                // The index is looked up again for each item because earlier removals shift
                // positions. The control is then trimmed at the same index, which works only while
                // it and items stay in the same order.
                int findIndex = this.items.FindIndex(item.Equals);
                if (findIndex >= 0)
                {
                    this.items.RemoveAt(findIndex);
                    this.control.RemoveAtIndex(findIndex);
                }
            }
        }
    }
}
