using System.Windows.Forms;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// Property grid whose description area height can be read and set; -1 hides the area.
	/// </summary>
	public class PropertyGridEx : PropertyGrid
	{
		private int m_descriptionAreaHeight = -1;

		/// <summary>
		/// Height of the description (help) area; -1 when it is hidden.
		/// </summary>
		public int DescriptionAreaHeight
		{
			get
			{
				if (!HelpVisible)
					return -1;
				Control area = FindDescriptionArea();
				return area != null ? area.Height : m_descriptionAreaHeight;
			}
			set
			{
				m_descriptionAreaHeight = value;
				HelpVisible = value >= 0;
				Control area = FindDescriptionArea();
				if (area != null && value >= 0)
					area.Height = value;
			}
		}

		// The description area is the grid's child control of the documentation/help kind.
		private Control FindDescriptionArea()
		{
			foreach (Control c in Controls)
			{
				string name = c.GetType().Name;
				if (name.Contains("DocComment") || name.Contains("Help"))
					return c;
			}
			return null;
		}
	}
}
