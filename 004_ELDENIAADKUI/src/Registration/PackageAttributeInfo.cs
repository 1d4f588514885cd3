/*
 * Pairs a package attribute with the assembly it was read from, so that registration code can
 * reach both and the assembly's file location together.
 */
using System;
using System.Reflection;


namespace ELDENIA.ADK.UI.Registration
{
	internal struct PackageAttributeInfo
	{
		#region Construction and Finalization
		
		public PackageAttributeInfo( PackageAttribute attribute, Assembly assembly )
		{
			m_Attribute = attribute;
			m_Assembly = assembly;
		}

		#endregion

		#region Public Properties

		public PackageAttribute Attribute
		{
			get { return m_Attribute; }
		}

		/// <summary>
		/// Read from the assembly on every access; a default-constructed instance has no assembly,
		/// so this throws NullReferenceException.
		/// </summary>
		public string AssemblyLocation
		{
			get { return m_Assembly.Location; }
		}

		public Assembly Assembly
		{
			get { return m_Assembly; }
		}

		#endregion

		#region Data Members

		private PackageAttribute m_Attribute;
		private Assembly m_Assembly;

		#endregion
	}
}
