using System.Collections;
using System.Collections.Generic;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// An ordered place where animations wait: the parking of a station or intersection, the seize
    /// area of a resource, a queue or a storage. Parent is the object that owns it.
    /// </summary>
    public class HoldingArea : SmObject, IAnimationContainer, IEnumerable<Animation>
    {
        private object _parent;
        private List<Animation> _items;

        public HoldingArea(object parent)
        {
            _parent = parent;
            _items = new List<Animation>();
        }

        public object Parent
        {
            get { return _parent; }
        }

        /// <summary>
        /// True when the animations behind one that leaves move up (a queue line).
        /// </summary>
        private bool _shift;
        public virtual bool Shift
        {
            get { return _shift; }
            set { _shift = value; }
        }

        public int Count
        {
            get { return _items.Count; }
        }

        public Animation this[int index]
        {
            get { return _items[index]; }
        }

        public int IndexOf(Animation item)
        {
            return _items.IndexOf(item);
        }

        /// <summary>
        /// Puts the animation at the 0-based position; a position past the end appends it.
        /// </summary>
        public void Insert(int index, Animation item)
        {
            if (index > _items.Count)
                index = _items.Count;
            _items.Insert(index, item);
        }

        public void Add(Animation item)
        {
            _items.Add(item);
        }

        public bool Remove(Animation item)
        {
            return _items.Remove(item);
        }

        public void Clear()
        {
            _items.Clear();
        }

        public IEnumerator<Animation> GetEnumerator()
        {
            return _items.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return _items.GetEnumerator();
        }
    }
}
