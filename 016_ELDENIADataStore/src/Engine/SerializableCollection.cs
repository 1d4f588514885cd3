/*
 * Base for collections in the data tree. It stores items in a ListWE and marks the root serializer
 * dirty on every add, insert or remove through the list's events. IListInt gives direct access to
 * the list operations, and ContainsDataObject finds items by ID.
 */
using System;
using System.Collections;
using System.Collections.Generic;

namespace ELDENIA.DataStore.Engine
{
	[System.Runtime.InteropServices.ComVisible(false)]
	public abstract class SerializableCollection : Serializable, IEnumerable, IRemovable, IListInt
	{
		protected ListWE<object> m_list;
		protected SerializableCollection()
		{
			m_list = new ListWE<object>();
			// The handlers are wired from construction, and each reads RootSerializer, so the root
			// must be set before the list changes.
			m_list.Added += List_Added;
			m_list.Inserted += List_Inserted;
			m_list.Removed += List_Removed;
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				// The handlers are detached only on explicit Dispose, not from the finalizer.
				m_list.Added -= List_Added;
				m_list.Inserted -= List_Inserted;
				m_list.Removed -= List_Removed;
			}
			base.Dispose(disposing);
		}

		public virtual IEnumerator GetEnumerator()
		{
			return m_list.GetEnumerator();
		}

		[System.Runtime.InteropServices.ComVisible(false)]
		public void Sort(IComparer<object> comparer)
		{
			m_list.Sort(comparer);
		}

		protected T[] ToArray<T>()
		{
			return (T[]) m_list.ToArray(typeof (T));
		}

		protected int ContainsDataObject(string id)
		{
			// Linear scan returning the first index whose DataObject has this ID, or -1. Items
			// that are not DataObjects are skipped.
			for (int i = 0; i < m_list.Count; i++)
			{
				DataObject item = m_list[i] as DataObject;
				if (item != null && item.ID == id)
				{
					return i;
				}
			}
			return -1;
		}

		protected virtual void RemoveObjectHierarchy(DataObject deleteTarget)
		{
			// Runs backwards so RemoveAt does not shift items still to be visited. Each item
			// clears its own hierarchy and is disposed before it leaves the list, and each must
			// implement IRemovable and IDisposable or the cast throws.
			for (int i = m_list.Count - 1; i >= 0; i--)
			{
				((IRemovable) m_list[i]).RemoveObjectHierarchy(deleteTarget);
				((IDisposable) m_list[i]).Dispose();
				m_list.RemoveAt(i);
			}
		}

		#region IRemovable Members

		void IRemovable.RemoveObjectHierarchy(DataObject deleteTarget)
		{
			RemoveObjectHierarchy(deleteTarget);
		}

		#endregion

		protected virtual void List_Added(object sender, ColEventArgs<object> e)
		{
			RootSerializer.IsDirty = true;
		}

		protected virtual void List_Removed(object sender, ColEventArgs<object> e)
		{
			RootSerializer.IsDirty = true;
		}

		protected virtual void List_Inserted(object sender, ColEventArgs<object> e)
		{
			RootSerializer.IsDirty = true;
		}

		#region IListInt Members

		void IListInt.RemoveAtInt(int index)
		{
			// These members act directly on m_list with no checks of their own.
			m_list.RemoveAt(index);
		}

		void IListInt.InsertInt(int index, object value)
		{
			m_list.Insert(index, value);
		}

		void IListInt.RemoveInt(object value)
		{
			m_list.Remove(value);
		}

		bool IListInt.ContainsInt(object value)
		{
			return m_list.Contains(value);
		}

		void IListInt.ClearInt()
		{
			m_list.Clear();
		}

		int IListInt.IndexOfInt(object value)
		{
			return m_list.IndexOf(value);
		}

		int IListInt.AddInt(object value)
		{
			return m_list.Add(value);
		}

		void IListInt.CopyToInt(Array array, int index)
		{
			m_list.CopyTo(array, index);
		}

		#endregion
	}
}
