using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// An item added to, inserted into or removed from a ListWE, with its index.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class ColEventArgs<T> : EventArgs
	{
		private T m_item;
		private int m_index;

		public ColEventArgs(T item, int index)
		{
			m_item = item;
			m_index = index;
		}

		public T Item { get { return m_item; } }

		public int Index { get { return m_index; } }
	}
}
