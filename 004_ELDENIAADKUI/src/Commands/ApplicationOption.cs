namespace ELDENIA.ADK.UI.Commands
{
	/// <summary>
	/// The application itself: the first token of the command line, the executable path.
	/// </summary>
	public class ApplicationOption : Command
	{
		public ApplicationOption(string[] args) : base(args)
		{
		}

		public override string CommandName
		{
			get { return System.Windows.Forms.Application.ExecutablePath; }
		}

		public override string CommandDescription
		{
			get { return "Usage: " + System.IO.Path.GetFileName(System.Windows.Forms.Application.ExecutablePath) + " [options]"; }
		}
	}
}
