namespace ELDENIA.ADK.UI.Commands
{
	/// <summary>
	/// Option: debug mode; services and tool windows marked [Debug] are loaded.
	/// </summary>
	public class DebugOption : Command
	{
		public DebugOption(string[] args) : base(args)
		{
		}

		public override string CommandName
		{
			get { return "debug"; }
		}

		public override string CommandDescription
		{
			get { return "/" + CommandName + " - Application runs in debug mode (development tools are shown)."; }
		}
	}
}
