using System;
using System.Collections;

namespace ELDENIA.ADK.UI.Commands
{
	/// <summary>
	/// The commands found on the command line, in their order there.
	/// </summary>
	public class CommandCollection : IEnumerable
	{
		protected ArrayList m_list = new ArrayList();

		public int Count
		{
			get { return m_list.Count; }
		}

		public Command this[int index]
		{
			get { return (Command)m_list[index]; }
		}

		public IEnumerator GetEnumerator()
		{
			return m_list.GetEnumerator();
		}

		public int Add(Command cmd)
		{
			return m_list.Add(cmd);
		}

		public void AddRange(Command[] cmds)
		{
			m_list.AddRange(cmds);
		}

		/// <summary>
		/// The first command of exactly that type, or Command.Empty.
		/// </summary>
		public Command GetCommandByType(Type type)
		{
			foreach (Command cmd in m_list)
				if (cmd.GetType() == type)
					return cmd;
			return Command.Empty;
		}

		/// <summary>
		/// The commands that perform an action; with includeServiceCommands false only those that
		/// need no services.
		/// </summary>
		public CommandAction[] GetCommandActions(bool includeServiceCommands)
		{
			ArrayList actions = new ArrayList();
			foreach (Command cmd in m_list)
			{
				CommandAction action = cmd as CommandAction;
				if (action != null && (includeServiceCommands || !action.ServicesRequired))
					actions.Add(action);
			}
			return (CommandAction[])actions.ToArray(typeof(CommandAction));
		}
	}
}
