/*
 * Wraps an untyped ArrayList so log items keep insertion order and are read back as LogItemBase;
 * the indexer casts each entry, while the enumerator yields them as plain objects.
 */
using System.Collections;

namespace ELDENIA.ADK.UI.Logging
{
	/// <summary>
	/// The items of a log, in the order they were added.
	/// </summary>
	public class LogItemsCollection : IEnumerable
	{
		private ArrayList m_list = new ArrayList();

		public int Count
		{
			get { return m_list.Count; }
		}

		public LogItemBase this[int index]
		{
			get { return (LogItemBase)m_list[index]; }
		}

		public int Add(LogItemBase item)
		{
			return m_list.Add(item);
		}

		public void AddRange(LogItemBase[] items)
		{
			m_list.AddRange(items);
		}

		/// <summary>
		/// Removes the first item equal to the given one; an item not in the list leaves it
		/// unchanged.
		/// </summary>
		public void Remove(LogItemBase item)
		{
			m_list.Remove(item);
		}

		public void RemoveAt(int index)
		{
			m_list.RemoveAt(index);
		}

		public void Clear()
		{
			m_list.Clear();
		}

		public IEnumerator GetEnumerator()
		{
			return m_list.GetEnumerator();
		}
	}
}
