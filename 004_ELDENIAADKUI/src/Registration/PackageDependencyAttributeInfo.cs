/*
 * Pairs a package dependency attribute with the assembly that declares it, giving registration
 * code access to the attribute, the assembly and the assembly's file location.
 */
using System;
using System.Reflection;
using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.Registration
{
	internal struct PackageDependencyAttributeInfo
	{
		#region Construction and Finalization
		
		public PackageDependencyAttributeInfo( PackageDependencyAttribute attribute, Assembly assembly )
		{
			m_Attribute = attribute;
			m_Assembly = assembly;
		}

		#endregion

		#region Public Properties

		public PackageDependencyAttribute Attribute
		{
			get { return m_Attribute; }
		}

		public string AssemblyLocation
		{
			// Read from the assembly on every access; a default-constructed instance has no
			// assembly, so this throws NullReferenceException.
			get { return m_Assembly.Location; }
		}

		public Assembly Assembly
		{
			get { return m_Assembly; }
		}

		#endregion

		#region Data Members

		private PackageDependencyAttribute m_Attribute;
		private Assembly m_Assembly;

		#endregion
	}
}
