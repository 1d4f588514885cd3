namespace ELDENIA.ADK.UI.Commands
{
	/// <summary>
	/// Menu command information of a command action: the menu path and text of the item that runs it.
	/// </summary>
	public class MenuCommandDef
	{
		private string m_menuPath;
		private string m_text;

		public MenuCommandDef(string menuPath, string text)
		{
			m_menuPath = menuPath;
			m_text = text;
		}

		public string MenuPath
		{
			get { return m_menuPath; }
		}

		public string Text
		{
			get { return m_text; }
		}
	}
}
