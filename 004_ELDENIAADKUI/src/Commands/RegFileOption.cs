namespace ELDENIA.ADK.UI.Commands
{
	/// <summary>
	/// Option: the registry file to use instead of the default one.
	/// </summary>
	public class RegFileOption : Command
	{
		public RegFileOption(string[] args) : base(args)
		{
			Params.Add(new CommandParameter(0, args));
		}

		public override string CommandName
		{
			get { return "regfile"; }
		}

		public override string CommandDescription
		{
			get { return "/" + CommandName + " path - Application uses the given registry file (.xml or .erc)."; }
		}
	}
}
