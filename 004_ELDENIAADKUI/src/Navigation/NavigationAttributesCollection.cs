using System.Collections;

namespace ELDENIA.ADK.UI.Navigation
{
	/// <summary>
	/// The attributes of a navigation segment, in their order.
	/// </summary>
	public class NavigationAttributesCollection : IEnumerable
	{
		private ArrayList m_list = new ArrayList();

		public int Add(NavigationAttribute attribute)
		{
			return m_list.Add(attribute);
		}

		public int Count
		{
			get { return m_list.Count; }
		}

		public NavigationAttribute this[int index]
		{
			get { return (NavigationAttribute)m_list[index]; }
		}

		/// <summary>
		/// The first attribute of that name, or null.
		/// </summary>
		public NavigationAttribute this[NavigationAttributeType type]
		{
			get
			{
				foreach (NavigationAttribute attribute in m_list)
					if (attribute.Name == type.ToString())
						return attribute;
				return null;
			}
		}

		public IEnumerator GetEnumerator()
		{
			return m_list.GetEnumerator();
		}
	}
}
