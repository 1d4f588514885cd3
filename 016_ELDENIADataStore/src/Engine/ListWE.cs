/*
 * A List<T> that raises an event on each change. Add, Insert, RemoveAt and everything routed
 * through them notify subscribers with the item and its index. AddWOE skips the event.
 */
using System;
using System.Collections.Generic;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// List with events: Add, Insert and Remove raise Added, Inserted and Removed; AddWOE adds
	/// without an event (used while loading).
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class ListWE<T> : List<T>
	{
		public event EventHandler<ColEventArgs<T>> Added;
		public event EventHandler<ColEventArgs<T>> Inserted;
		public event EventHandler<ColEventArgs<T>> Removed;

		/// <summary>
		/// These methods hide rather than override List&lt;T&gt;, so calls made through a
		/// List&lt;T&gt; or interface reference raise no event.
		/// </summary>
		public new int Add(T item)
		{
			base.Add(item);
			int index = Count - 1;
			if (Added != null) Added(this, new ColEventArgs<T>(item, index));
			return index;
		}

		public int AddWOE(T item)
		{
			base.Add(item);
			return Count - 1;
		}

		public new void AddRange(IEnumerable<T> items)
		{
			// Each item goes through Add, so one Added event fires per item.
			foreach (T item in items) Add(item);
		}

		public void AddRange(System.Collections.IEnumerable items)
		{
			// Each element is cast to T, and an element of another type throws
			// InvalidCastException partway through.
			foreach (T item in items) Add(item);
		}

		public new void Insert(int index, T item)
		{
			base.Insert(index, item);
			if (Inserted != null) Inserted(this, new ColEventArgs<T>(item, index));
		}

		public new bool Remove(T item)
		{
			// Removal is routed through RemoveAt so that Removed fires with the item's former
			// index.
			int index = IndexOf(item);
			if (index < 0) return false;
			RemoveAt(index);
			return true;
		}

		public new void RemoveAt(int index)
		{
			// The item is read before removal so the event can still report it.
			T item = this[index];
			base.RemoveAt(index);
			if (Removed != null) Removed(this, new ColEventArgs<T>(item, index));
		}

		public new void Clear()
		{
			// Removes items from the end, so every remaining index stays valid and Removed fires
			// once per item, highest index first.
			for (int i = Count - 1; i >= 0; i--) RemoveAt(i);
		}

		public void CopyTo(Array array, int index)
		{
			((System.Collections.ICollection)this).CopyTo(array, index);
		}

		public Array ToArray(Type type)
		{
			// Throws if the list's elements cannot be stored in an array of the given type.
			Array result = Array.CreateInstance(type, Count);
			CopyTo(result, 0);
			return result;
		}
	}
}
