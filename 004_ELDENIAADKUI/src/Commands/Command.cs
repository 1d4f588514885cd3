namespace ELDENIA.ADK.UI.Commands
{
	/// <summary>
	/// Abstract class defining base command.
	/// </summary>
	public abstract class Command
	{
		/// <summary>
		/// One shared instance serves as the null-object command, so IsEmpty is true only for this
		/// object.
		/// </summary>
		private static readonly Command m_emptyCommand = new EmptyCommand();

		///<summary>
		/// Collection of parameters of this command.
		///</summary>
		protected ParametersCollection m_params;
		///<summary>
		/// List of command arguments.
		///</summary>
		protected string[] m_Args;
		///<summary>
		/// Identifies if command was created by system. This is used by IsEmpty property
		///</summary>
		private bool m_isEmpty;

		/// <summary>
		/// Returns identification of command. If identification is a part of command string, it has to begin with '/' char (ie: "/clean"). Returns NULL if command doesn't start in the command line.
		/// </summary>
		public abstract string CommandName
		{ get; }
		
		/// <summary>
		/// Returns description of command. This is help info to command usage.
		/// </summary>
		public abstract string CommandDescription
		{ get; }

		/// <summary>
		/// Base constructor.
		/// </summary>
		/// <param name="Args">Command line arguments from which command is created.</param>
		protected Command(string[] Args)
		{
			// The argument array is stored as given; Arguments returns this same array.
			m_Args = Args;
			m_isEmpty = false;
			m_params = new ParametersCollection();
		}

		/// <summary>
		/// Constructor for special instance. It better to use 'Empty' property to obtain instance of empty commadn. Do not use this method.
		/// </summary>
		private Command()
		{
			// Params is null only on the empty instance, so callers must check IsEmpty before
			// using it.
			m_Args = null;
			m_isEmpty = true;
			m_params = null;
		}
	
		/// <summary>
		/// Returns true if this command is empty instance. This only answers, how the instance was created, NOT if there is 'no command'.
		/// </summary>
		public bool IsEmpty
		{
			get { return m_isEmpty; }
		}

		/// <summary>
		/// This notes, that command should not be presented in the possible command line options.
		/// </summary>
		public virtual bool IsPublicCommand
		{
			get { return true; }
		}
		/// <summary>
		/// Returns list of command arguments.
		/// </summary>
		/// <returns>Command line arguments from which command is created.</returns>
		public string[] Arguments
		{
			get { return m_Args; }
		}

		/// <summary>
		/// Returns collection of command parameters.
		/// </summary>
		public ParametersCollection Params
		{
			get { return m_params; }
		}

		/// <summary>
		/// Chaining to the private base constructor is possible only because this class is nested
		/// inside Command.
		/// </summary>
		private class EmptyCommand : Command
		{
			public EmptyCommand() : base(){}

			/// <summary>
			/// A null name keeps this command from matching anything on the command line.
			/// </summary>
			public override string CommandName
			{get { return null; }}
			public override string CommandDescription
			{get { return null; }}
		}

		/// <summary>
		/// Returns empty command. This is command without command details. Equivalent of NULL command.
		/// </summary>
		/// <returns>Command implementation.</returns>
		public static Command Empty
		{
			get { return m_emptyCommand; }
		}
	}//abstract class Command


	/// <summary>
	/// CommandAction class.
	/// </summary>
	public abstract class CommandAction : Command
	{
		/// <summary>
		/// Base constructor.
		/// </summary>
		/// <param name="Args">Command line arguments from which command is created.</param>
		protected CommandAction(string[] Args) : base(Args){}

		///<summary>
		/// indicates that those services is required by action.
		///</summary>
		public virtual bool ServicesRequired
		{
			get { return false; }
		}
		/// <summary>
		/// Returns priority of this action.
		/// </summary>
		/// <returns></returns>
		public virtual CommandPriority Priority
		{
			get { return CommandPriority.Normal; }
		}
		/// <summary>
		/// Executes command.
		/// </summary>
		public abstract void Execute();

		/// <summary>
		/// Returns exit code. 0 means no option.
		/// </summary>
		public virtual int ReturnValue
		{
			get { return 0; }
		}

		/// <summary>
		/// Returns menu command information.
		/// </summary>
		/// <returns>Menu command information.</returns>
		public virtual MenuCommandDef GetMenuCommand()
		{
			// Null means the action adds no menu command.
			return null;
		}
	}//class CommandAction
}
