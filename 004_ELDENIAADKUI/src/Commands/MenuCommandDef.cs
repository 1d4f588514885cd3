namespace ELDENIA.ADK.UI.Commands
{
	/// <summary>
	/// Menu command information of a command action: the menu item that runs it.
	/// </summary>
	public class MenuCommandDef
	{
	}
}
