namespace ELDENIA.ADK.UI.ToolWindows
{
	/// <summary>
	/// An item of a toolbox group: caption, image index in the toolbox's image list and the
	/// object the item stands for.
	/// </summary>
	public class ToolboxItem
	{
		private string m_caption;
		private int m_imageIndex;
		private object m_data;
		private bool m_enabled = true;

		public ToolboxItem(string caption, int imageIndex, object data) : this(caption, imageIndex, data, true)
		{
		}

		public ToolboxItem(string caption, int imageIndex, object data, bool enabled)
		{
			m_caption = caption;
			m_imageIndex = imageIndex;
			m_data = data;
			m_enabled = enabled;
		}

		public string Caption
		{
			get { return m_caption; }
		}

		public int ImageIndex
		{
			get { return m_imageIndex; }
		}

		public object Data
		{
			get { return m_data; }
		}

		/// <summary>
		/// A disabled item cannot be selected.
		/// </summary>
		public bool Enabled
		{
			get { return m_enabled; }
			set { m_enabled = value; }
		}
	}
}
