using System;
using System.Collections.Generic;



namespace TorvaZa.SolviTo
{
    /// <summary>
    /// Provides a set without regard to order.
    /// It's not a powerful type, but just enough for our purpose.
    /// 
    /// It's implemented using a dictionary whose keys are the elements of the set.
    /// 
    /// You should not rely on the identity of reference types staying the same after storing
    /// them in this set. You don't necessarily control the lifetime or 
    /// mutability of the reference types that you might store in the set - it's simply not designed to handle 
    /// that case.
    /// </summary>
    /// <typeparam name="T">The type of the elements to store in this set. It must be a reference type.</typeparam>
    internal class Set<T> : IEnumerable<T> where T : class
    {
        /// <summary>
        /// Only the keys matter; every value is the empty string, so equality and hashing of T
        /// decide membership.
        /// </summary>
        Dictionary<T, string> dictionary;

        /// <summary>
        /// Constructs an empty set.
        /// </summary>
        public Set()
        {
            dictionary = new Dictionary<T, string>();
        }

        /// <summary>
        /// Constructs a set from a collection of existing elements.
        /// </summary>
        /// <param name="items">The elements that this new set will contains.</param>
        public Set(params T[] items) : this()
        {
            // The cast selects the enumerable overload; without it the call would bind to Add(T)
            // and add the array itself.
            Add((IEnumerable<T>)items);
        }

        /// <summary>
        /// Constructs a set from a collection of existing elements.
        /// </summary>
        /// <param name="items">The elements that this new set will contains.</param>
        public Set(IEnumerable<T> items) : this()
        {
            Add(items);
        }
        

        #region IEnumerable<T> Members

        /// <summary>
        /// Gets an enumerator of the elements in this set.
        /// </summary>
        /// <returns>An enumerator of the elements in this set.</returns>
        public IEnumerator<T> GetEnumerator()
        {
            // Order follows the dictionary's internal layout and must not be relied on.
            return dictionary.Keys.GetEnumerator();
        }

        #endregion

        #region IEnumerable Members

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return dictionary.Keys.GetEnumerator();
        }

        #endregion

        /// <summary>
        /// Adds an item to this set. It's a no-op if the item is already in this set.
        /// </summary>
        /// <param name="item">The item to be added.</param>
        public void Add(T item)
        {
            // Indexer assignment overwrites instead of throwing, which makes adding a duplicate a
            // no-op. A null item throws from the dictionary.
            dictionary[item] = string.Empty;
        }

        /// <summary>
        /// Adds a collection of items to this set. Use this when there's no need to construct a new set.
        /// </summary>
        /// <param name="items">An enumerable of the items to be added.</param>
        public void Add(IEnumerable<T> items)
        {
            if (items == null)
            {
                // A null collection throws, while a null element inside it still reaches Add(T)
                // and throws there.
                throw new ArgumentNullException();
            }
            foreach (T item in items)
            {
                Add(item);
            }
        }

        /// <summary>
        /// Removes an item from this set. It's a no-op if the item is not in this set.
        /// </summary>
        /// <param name="item">The item to be removed</param>
        /// <returns>true if the item is in the set before removal and false otherwise.</returns>
        public bool Remove(T item)
        {
            // Null is never stored, so it is reported as absent rather than passed to the
            // dictionary, which would throw.
            if (item == null)
            {
                return false;
            }
            return dictionary.Remove(item);
        }

        /// <summary>
        /// Removes items from this set. Use this when there's no need to construct a new set. The speed of this method is linear to
        /// the size of the collection passed in.
        /// </summary>
        /// <param name="items">An enumerable of the items to be removed.</param>
        public void Remove(IEnumerable<T> items)
        {
            if (items == null)
            {
                throw new ArgumentNullException();
            }
            foreach (T item in items)
            {
                // Items not in the set are skipped silently; the return value of each removal is
                // discarded.
                Remove(item);
            }
        }

        /// <summary>
        /// Determines if an item is in this set.
        /// </summary>
        /// <param name="item">The item to test for existence in this set.</param>
        /// <returns>true is the item is in this set and false otherwise.</returns>
        public bool Contains(T item)
        {
            // Same null guard as Remove, so Contains(null) is false instead of an exception.
            if (item == null)
            {
                return false;
            }
            return dictionary.ContainsKey(item);
        }

        /// <summary>
        /// Empties this set so that it contains 0 element.
        /// </summary>
        public void Clear()
        {
            dictionary.Clear();
        }

        /// <summary>
        /// Gets the number of elements in this set.
        /// </summary>
        public int Count
        {
            get { return dictionary.Count; }
        }
    }
}
