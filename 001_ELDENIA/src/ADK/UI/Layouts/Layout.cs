using System.Collections.Generic;

namespace ELDENIA.ADK.UI.Layouts
{
	/// <summary>
	/// A set of named layout values (one per control).
	/// </summary>
	public class Layout
	{
		private Dictionary<string, LayoutItem> m_items = new Dictionary<string, LayoutItem>();

		public void AddLayoutItem(LayoutItem item)
		{
			m_items[item.Name] = item;
		}

		/// <summary>
		/// The item of that name, or null.
		/// </summary>
		public LayoutItem this[string name]
		{
			get
			{
				LayoutItem item;
				return m_items.TryGetValue(name, out item) ? item : null;
			}
		}

		public ICollection<LayoutItem> Items
		{
			get { return m_items.Values; }
		}
	}
}
