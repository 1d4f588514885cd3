using System;

namespace ELDENIA.ADK.UI.Commands
{
	/// <summary>
	/// Where a command class is found: the assembly file and the full class name.
	/// </summary>
	public class NamespaceClassName
	{
		private string m_assembly;
		private string m_className;

		public NamespaceClassName(string assembly, string className)
		{
			m_assembly = assembly;
			m_className = className;
		}

		public NamespaceClassName(Type type) : this(type.Assembly.Location, type.FullName)
		{
		}

		public string Assembly
		{
			get { return m_assembly; }
		}

		public string ClassName
		{
			get { return m_className; }
		}
	}
}
