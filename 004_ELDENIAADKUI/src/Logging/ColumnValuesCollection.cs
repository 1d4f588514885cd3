using System;
using System.Collections;


namespace ELDENIA.ADK.UI.Logging
{
	#region class ColumnValuesCollection
	/// <summary>
	/// This class encapsulates custom column values for a <see cref="LogEntry"/> class.
	/// </summary>
	public class ColumnValuesCollection : ICollection
	{
		/// <summary>
		/// Internal ArrayList wrapped instance.
		/// </summary>
		protected ArrayList m_List;

		/// <summary>
		/// Constructor.
		/// </summary>
		public  ColumnValuesCollection()
		{
			m_List = new ArrayList();
		}

		/// <summary>
		/// Wrapps a method of underlying ArrayList
		/// </summary>
		public int Add(object item)
		{
			return m_List.Add(item);
		}

		/// <summary>
		/// Wrapps a method of underlying ArrayList
		/// </summary>
		public void AddRange(object[] items)
		{
			m_List.AddRange(items);
		}

		/// <summary>
		/// Removes all items in the collection.
		/// </summary>
		public void Clear()
		{
			m_List.Clear();
		}

		/// <summary>
		/// Wrapps indexer to ArrayList.
		/// </summary>
		public object this [int index]
		{
			get
			{
				// Any failure on read is rethrown as a plain Exception naming the index; the
				// setter passes ArrayList's own exception through unchanged.
				try
				{
					return m_List[index];
				}
				catch
				{
					throw new Exception("ColumnValuesCollection index(" + index.ToString()+ ") out of bounds.");
				}
			}
			set
			{
				m_List[index] = value;
			}
		}

		/// <summary>
		/// Converts List to string array.
		/// </summary>
		/// <returns>String array of values.</returns>
		public string[] ToArray()
		{
			return (string[])m_List.ToArray(typeof(string));
		}

		#region ICollection Members
		/// <summary>
		/// See <see cref="IEnumerable.GetEnumerator"/>.
		/// </summary>
		public IEnumerator GetEnumerator()
		{
			return m_List.GetEnumerator();
		}

		/// <summary>
		/// See <see cref="ICollection.Count"/>.
		/// </summary>
		public int Count
		{
			get { return m_List.Count; }
		}

		/// <summary>
		/// See <see cref="ICollection.IsSynchronized"/>.
		/// </summary>
		public bool IsSynchronized
		{
			get { return m_List.IsSynchronized; }
		}

		/// <summary>
		/// See <see cref="ICollection.SyncRoot"/>.
		/// </summary>
		public object SyncRoot
		{
			get { return m_List.SyncRoot; }
		}

		/// <summary>
		/// See <see cref="ICollection.CopyTo"/>.
		/// </summary>
		public void CopyTo(Array array, int index)
		{
			// This method simply calls the corresponding method of the 
			// underlying ArrayList.
			m_List.CopyTo(array, index);
		}
		#endregion
	}
	#endregion
}
