namespace ELDENIA.ADK.UI.Commands
{
	/// <summary>
	/// Unregisters application from any PLCopen environment
	/// </summary>
	public class UnregisterCommand: CommandAction
	{
		#region Instance members

		/// <summary>Unregister XML command name</summary>
		protected CommandParameter m_xml;
		/// <summary>Unregister all command name</summary>
		protected CommandParameter m_all;
		/// <summary>Unregister log command name</summary>
		protected CommandParameter m_log;
		/// <summary>Unregister e r c  registration command name</summary>
		protected CommandParameter m_erc;
		/// <summary>Unregister test command name</summary>
		protected CommandParameter m_test;

		#endregion Instance members

		#region Constructors
		
		/// <summary>
		/// Initializes a new instance of the <see cref="UnregisterCommand"/> class.
		/// </summary>
		/// <param name="args">The args.</param>
		public UnregisterCommand(string[] args): base(args)
		{
			m_all = new CommandParameter("all", args);
			m_log = new CommandParameter("log", args);
			m_test = new CommandParameter("test", args);

			// Only "all", "log" and "test" are registered as recognised parameters.
			this.Params.AddRange(new CommandParameter[] { m_all, m_log, m_test });
		}

		#endregion Constructors
		
		#region CommandAction Members

		public override string CommandName
		{
			get { return "unregister"; }
		}

		public override string CommandDescription
		{
			get { return "/" + CommandName + " [log|all|test] - Application is unregistered. \"log\" parameter - log to file. \"all\" parameter is used for developer purposes. \"test\" parameter is used for testing purposes."; }
		}


		public override void Execute()
		{
			Registration.RegistrationHelper oHelper = new ELDENIA.ADK.UI.Registration.RegistrationHelper();
			// The log flag is parsed but not passed to the helper.
			oHelper.UnregisterApplication(m_all.IsSpecified, m_test.IsSpecified);

			// Unregistering always ends the manager run, rather than continuing into normal
			// start-up.
			throw new StopManagerExecutionException();
		}

		#endregion CommandAction Members
	}
}
