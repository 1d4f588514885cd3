using System;
using ELDENIA.ADK.UI.Logging.FilterItems;
using ELDENIA.ADK.UI.Logging.FilterItems.LogItemProperties;
using System.IO;
using Registrar.Common;


namespace ELDENIA.ADK.UI.Logging
{
	public delegate void ItemAddedEventHandler(object sender, ItemAddedArgs e);
	public delegate void ItemInfoEventHandler(object sender, ItemInfoArgs e);

	public class ItemAddedArgs : EventArgs
	{
		private LogItemBase[] m_LogItems;

		public ItemAddedArgs(LogItemBase[] logItems)
		{
			m_LogItems = logItems;
		}

		public LogItemBase[] Items
		{
			get
			{
				return m_LogItems;
			}
		}
	}

	public class ItemInfoArgs : EventArgs
	{
		private LogItemBase m_LogItem;
		public ItemInfoArgs(LogItemBase logItem)
		{
			m_LogItem = logItem;
		}

		public LogItemBase Item
		{
			get
			{
				return m_LogItem;
			}
		}
	}


	/// <summary>
	/// Basic implementation of ProxyLogManager class.
	/// It provides direct working mode, where LogItems contained in collection, 
	/// and all the logging actions are applied directly to collection.
	/// </summary>
	public class LogManager : ProxyLogManager
	{

		public LogManager()
			: this(null)
		{
		}

		public LogManager(IFilter filter)
			: base(filter)
		{
			m_LogItems = new LogItemsCollection();
		}

		/// <summary>
		/// While an update is in progress the item goes into the cache without filtering or an
		/// event, and -1 is returned.
		/// </summary>
		public override int AddItem(LogItemBase logItem)
		{
			int returnIndex = -1;
			if (IsUpdatingInternal)
			{
				m_LogItemsCache.Add(logItem);
			}
			else
			{
				// filter the logItem input item. Contains such item after filtering an empty collection
				LogItemBase[] itemArray = new LogItemBase[] { logItem };
				if (Filter != null)
				{
					// The filter may drop the item; -1 is then returned and no event is raised.
					itemArray = Filter.FilterItemRange(itemArray);
				}

				// if the filtering result is something else than null item, add such item to the collection and invoke itemAdded event
				if (itemArray != null && itemArray.Length > 0)
				{
					returnIndex = m_LogItems.Add(logItem);
					OnItemAdded(new ItemAddedArgs(itemArray));
				}
			}
			return returnIndex;
		}

		/// <summary>
		/// In update mode raw items are cached; filtering and the added event wait until later.
		/// </summary>
		public override void AddItemRange(LogItemBase[] logItems)
		{
			if (IsUpdatingInternal)
			{
				m_LogItemsCache.AddRange(logItems);
			}
			else
			{
				// filter the logItems input item collection. 
				if (Filter != null)
				{
					logItems = Filter.FilterItemRange(logItems);
				}

				// if the filtering result is not an empty collection, add such collectiom to the collection and invoke itemAdded event
				if (logItems != null && logItems.Length > 0)
				{
					m_LogItems.AddRange(logItems);
					OnItemAdded(new ItemAddedArgs(logItems));
				}
			}
		}

		public override void Clear()
		{
			m_LogItems.Clear();
			base.Clear();
		}

		public override void ClearByType(Type itemType)
		{
			if (itemType.IsSubclassOf(typeof(LogItemBase)))
			{
				// Walks backwards so that removing an item does not shift the indices still to be
				// visited.
				for (int i = m_LogItems.Count - 1; i >= 0; i--)
				{
					if (itemType.IsInstanceOfType(m_LogItems[i]))
					{
						RemoveItem(i);
					}
				}
			}
		}

		/// <summary>
		/// Removal is ignored during an update; the event is raised before the item leaves the
		/// collection.
		/// </summary>
		public override void RemoveItem(int index)
		{
			if (IsUpdatingInternal)
				return;

			if (index >= 0 && index < m_LogItems.Count)
			{
				OnBeforeItemRemoved(new ItemInfoArgs(m_LogItems[index]));
				m_LogItems.RemoveAt(index);
			}
		}

		public override void RemoveItem(LogItemBase logItem)
		{
			if (IsUpdatingInternal)
				return;

			// The event fires even when the item is not in the collection.
			OnBeforeItemRemoved(new ItemInfoArgs(logItem));
			m_LogItems.Remove(logItem);
		}

		public bool SaveToFile(string filePath, bool append)
		{
			try
			{
				// An exception before Close leaves the writer open; every failure is reported and
				// turned into a false result.
				StreamWriter sw = new StreamWriter(filePath, append);
				DateTime now = DateTime.Now;
				// The header is written in month/day/year order using local time.
				sw.WriteLine(String.Format("Created: {0:00}/{1:00}/{2:0000} {3:00}:{4:00}:{5:00}",
					now.Month, now.Day, now.Year, now.Hour, now.Minute, now.Second));
				sw.WriteLine("");

				foreach (LogItemBase item in Items)
				{
					sw.WriteLine(item.Message);
				}
				sw.Flush();
				sw.Close();
			}
			catch (Exception e)
			{
				CReports.ReportError(e);
				return false;
			}

			return true;
		}

		public bool SaveToFile(string filePath)
		{
			return SaveToFile(filePath, false);
		}
	}
}
