using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// One alternative type of an object property; ordered by type name.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class AltPropertyInfo : IComparable
	{
		private Type m_type;

		public AltPropertyInfo(Type type)
		{
			m_type = type;
		}

		public Type Type { get { return m_type; } }

		public int CompareTo(object obj)
		{
			return string.CompareOrdinal(m_type.Name, ((AltPropertyInfo)obj).m_type.Name);
		}
	}
}
