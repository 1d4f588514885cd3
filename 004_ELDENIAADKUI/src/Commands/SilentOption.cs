namespace ELDENIA.ADK.UI.Commands
{
	/// <summary>
	/// Option: no dialogs while the application registers or unregisters.
	/// </summary>
	public class SilentOption : Command
	{
		public SilentOption(string[] args) : base(args)
		{
		}

		public override string CommandName
		{
			get { return "silent"; }
		}

		public override string CommandDescription
		{
			get { return "/" + CommandName + " - No dialogs are shown during registration."; }
		}
	}
}
