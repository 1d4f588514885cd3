using System;

namespace ELDENIA.ADK.UI.Commands
{
	/// <summary>
	/// One parameter of a command line command. A named parameter ("xml" of /register xml) is
	/// specified when its name is among the command's arguments, compared ignoring case; its value is
	/// its name. A positional parameter (the path of /regfile path) is specified when the command has
	/// an argument at its position; its value is that argument.
	/// </summary>
	public class CommandParameter
	{
		private string m_value;
		private bool m_isSpecified;
		private int m_fixedPosition;

		/// <summary>
		/// Named parameter.
		/// </summary>
		public CommandParameter(string name, string[] args)
		{
			m_value = name;
			m_fixedPosition = -1;
			if (args != null)
				foreach (string arg in args)
					if (String.Compare(arg, name, true) == 0)
						m_isSpecified = true;
		}

		/// <summary>
		/// Positional parameter.
		/// </summary>
		public CommandParameter(int position, string[] args)
		{
			m_fixedPosition = position;
			if (args != null && position < args.Length)
			{
				m_value = args[position];
				m_isSpecified = true;
			}
		}

		public bool IsSpecified
		{
			get { return m_isSpecified; }
		}

		public string ParameterValue
		{
			get { return m_value; }
		}

		/// <summary>
		/// Position among the arguments; -1 for a named parameter.
		/// </summary>
		public int FixedPosition
		{
			get { return m_fixedPosition; }
		}
	}
}
