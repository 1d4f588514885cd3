using System.Windows.Forms;

namespace ELDENIA.ADK.UI.Layouts
{
	/// <summary>
	/// Stores the layout of a control into a Layout and restores it from there.
	/// </summary>
	public abstract class ControlLayout
	{
		protected Control m_control;

		protected ControlLayout(Control control)
		{
			m_control = control;
		}

		public abstract void StoreLayout(Layout layout);

		public abstract void RestoreLayout(Layout layout);
	}
}
