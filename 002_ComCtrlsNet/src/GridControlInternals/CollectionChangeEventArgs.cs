using System;

namespace ComCtrlsNet.GridControlInternals
{
    /// <summary>
    /// Event data for a collection change; both values are fixed at construction and exposed
    /// read-only, so handlers cannot alter what other handlers see.
    /// </summary>
    public class CollectionChangeEventArgs : EventArgs
    {
        private int _index;
        private object _item;

        /// <summary>
        /// Initializes a new instance of CollectionChangedEventArgs.
        /// </summary>
        /// <param name="index">Index of the Collection item being changed, added or removed</param>
        /// <param name="item">The object being changed, added or removed to or from the Collection</param>
        public CollectionChangeEventArgs(int index, object item)
        {
            // The index is stored as given with no range check, so a handler must not assume it is
            // valid in the collection at the time the event is read.
            _index = index;
            _item = item;
        }

        /// <summary>
        /// Index of the Collection item being changed, added or removed.
        /// </summary>
        public int Index
        {
            get
            {
                return _index;
            }
        }

        /// <summary>
        /// The Object being changed, added or removed to or from the Collection
        /// </summary>
        public object Item
        {
            get
            {
                return _item;
            }
        }
    }

}
