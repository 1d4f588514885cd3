using System.Collections;
using System.Collections.Generic;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// A queue of the model: entities wait in it in rank order and move up when one leaves. The
    /// other ordered places where animations wait (storages, holding areas) are queues too.
    /// </summary>
    public class Queue : SmObject, IAnimationContainer, IEnumerable<Animation>
    {
        private string _name;
        private List<Animation> _items;

        public Queue(string name)
        {
            _name = name;
            _items = new List<Animation>();
        }

        public string Name
        {
            get { return _name; }
        }

        /// <summary>
        /// Simulated time an entity takes to walk into the queue; 0 (the default) adds no pause.
        /// </summary>
        public double ArrivalTime { get; set; }

        /// <summary>
        /// True when the animations behind one that leaves move up (a queue line).
        /// </summary>
        private bool _shift = true;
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

        public override string ToString()
        {
            return _name;
        }
    }
}
