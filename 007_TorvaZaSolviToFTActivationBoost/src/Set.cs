/*
 * Holds a set of reference-type items as the keys of a dictionary whose values are unused empty
 * strings, so membership, equality and hashing follow the key type's Equals and GetHashCode.
 * Adding an item already present changes nothing, and enumeration yields the keys in the
 * dictionary's own order.
 */
using System;
using System.Collections.Generic;

namespace TorvaZa.SolviTo.FTActivationBoost
{
    internal class Set<T> : IEnumerable<T> where T : class
    {
        private Dictionary<T, string> dictionary;

        public Set()
        {
            dictionary = new Dictionary<T, string>();
        }
        public Set(params T[] items) : this()
        {
            Add(items);            
        }
        public Set(IEnumerable<T> items) : this()
        {
            Add(items);
        }
        public IEnumerator<T> GetEnumerator()
        {
            return dictionary.Keys.GetEnumerator();
        }
        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            return dictionary.Keys.GetEnumerator();
        }
        public void Add(T item)
        {
            // Assigning through the indexer overwrites rather than throwing on a duplicate; a null
            // item still throws from the dictionary.
            dictionary[item] = string.Empty;
        }
        public void Add(IEnumerable<T> items)
        {
            if (null == items)
            {
                throw new ArgumentNullException();
            }
            foreach (T item in items)
            {
                Add(item);
            }
        }
        public bool Remove(T item)
        {
            // The cast to object allows the null test; Remove and Contains answer false for null
            // instead of letting the dictionary throw.
            if (null == (object)item)
            {
                return false;
            }
            return dictionary.Remove(item);
        }
        public void Remove(IEnumerable<T> items)
        {
            if (null == items)
            {
                throw new ArgumentNullException();
            }
            foreach (T item in items)
            {
                Remove(item);
            }
        }
        public bool Contains(T item)
        {
            if (null == (object)item)
            {
                return false;
            }
            return dictionary.ContainsKey(item);
        }
        public void Clear()
        {
            dictionary.Clear();
        }

        public int Count
        {
            get
            {
                return dictionary.Count;
            }
        }
    }
}
