/*
 * Holds one name and string value, fixed at construction; Layout keys items by Name, so a
 * same-named item replaces the earlier one.
 */
namespace ELDENIA.ADK.UI.Layouts
{
	/// <summary>
	/// One named layout value.
	/// </summary>
	public class LayoutItem
	{
		private string m_name;
		private string m_value;

		public LayoutItem(string name, string value)
		{
			m_name = name;
			m_value = value;
		}

		public string Name
		{
			get { return m_name; }
		}

		public string Value
		{
			get { return m_value; }
		}
	}
}
