using System.Collections.Generic;

namespace ELDENIA.ADK.UI.ToolWindows
{
	/// <summary>
	/// A group of toolbox items under a caption; its items show while it is expanded.
	/// </summary>
	public class ToolboxGroup
	{
		private string m_caption;
		private List<ToolboxItem> m_items = new List<ToolboxItem>();
		private bool m_expanded;

		public ToolboxGroup(string caption)
		{
			m_caption = caption;
		}

		public string Caption
		{
			get { return m_caption; }
		}

		public List<ToolboxItem> Items
		{
			get { return m_items; }
		}

		public bool Expanded
		{
			get { return m_expanded; }
			set { m_expanded = value; }
		}
	}
}
