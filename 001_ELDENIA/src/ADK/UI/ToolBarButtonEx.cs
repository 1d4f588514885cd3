using System.Windows.Forms;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// Toolbar button that carries the parameter of its action (like MenuItemEx does for menu
	/// items).
	/// </summary>
	public class ToolBarButtonEx : ToolBarButton
	{
		private string m_actionParameter = "";

		public string ActionParameter
		{
			get { return m_actionParameter; }
			set { m_actionParameter = value; }
		}
	}
}
