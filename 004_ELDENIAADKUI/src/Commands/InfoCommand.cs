namespace ELDENIA.ADK.UI.Commands
{
	/// <summary>
	/// Immediate command that shows information about command line options.
	/// </summary>
	public class InfoCommand : CommandAction
	{
		///<summary>
		/// Base constructor
		///</summary>
		///<param name="Args">Arguments</param>
		public InfoCommand(string[] Args) : base(Args)
		{ }
		///<summary>
		/// Name of command
		///</summary>
		public override string CommandName
		{
			get { return "?"; }
		}
		///<summary>
		/// Description of command
		///</summary>
		public override string CommandDescription
		{
			get
			{
				// For example, this produces "/? - Application command line usage.".
				return "/" + CommandName + " - Application command line usage.";
			}
		}

		/// <summary>
		/// High priority.
		/// </summary>
		public override CommandPriority Priority
		{
			get { return CommandPriority.High; }
		}

		/// <summary>
		/// Execute option
		/// </summary>
		public override void Execute()
		{
			string Mess = null;

			// Mess starts as null, and concatenating null with a string gives just that string, so
			// no separate initialisation is needed.
			Mess += ApplicationCommands.ApplicationOption.CommandDescription + "\r\n\r\n";
			Mess += "Possible options:\r\n";

			Command[] val = System.Linq.Enumerable.ToArray(ApplicationCommands.Instance.GetAllPossibleCommands());
			string pcor;
			
			foreach (Command co in val)
			{
				// The application option is described once in the header above, so it is skipped
				// here, as are commands that are not public.
				if (! (co is ApplicationOption) && co.IsPublicCommand)
				{
					pcor = co.CommandDescription;
					Mess += "\t" + pcor + "\r\n";
				}
			}

			CReports.ReportInfo(Mess);

			// Throwing stops the remaining command processing once the usage text has been shown.
			throw new StopManagerExecutionException();
		}
	} // InfoCommand
}
