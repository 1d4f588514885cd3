namespace ELDENIA.ADK.UI.Commands
{
	/// <summary>
	/// Option: the application runs for testing.
	/// </summary>
	public class TestOption : Command
	{
		public TestOption(string[] args) : base(args)
		{
		}

		public override string CommandName
		{
			get { return "test"; }
		}

		public override string CommandDescription
		{
			get { return "/" + CommandName + " - Application runs in test mode."; }
		}
	}
}
