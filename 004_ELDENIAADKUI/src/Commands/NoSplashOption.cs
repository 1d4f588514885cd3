namespace ELDENIA.ADK.UI.Commands
{
	/// <summary>
	/// Option: no splash screen while the application starts.
	/// </summary>
	public class NoSplashOption : Command
	{
		public NoSplashOption(string[] args) : base(args)
		{
		}

		public override string CommandName
		{
			get { return "nosplash"; }
		}

		public override string CommandDescription
		{
			get { return "/" + CommandName + " - Application starts without the splash screen."; }
		}
	}
}
