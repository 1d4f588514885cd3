using System;
using System.Reflection;

namespace ELDENIA.ADK.UI.Resources
{
	/// <remarks>
	/// Allows default namespace of the assembly resources to be
	/// specified.
	/// </remarks>
	[AttributeUsage(AttributeTargets.Assembly, AllowMultiple=false)]
	public class AssemblyDefaultNamespaceAttribute : System.Attribute
	{
		/// <summary>
		/// This value is prefixed to partial resource names, with a dot, by ResourceHelper.
		/// </summary>
		private readonly string m_defaultNamespace;

		public AssemblyDefaultNamespaceAttribute(string namespaceName)
		{
			m_defaultNamespace = namespaceName;
		}

		public string DefaultNamespace
		{
			get { return m_defaultNamespace; }
		}
	}
}
