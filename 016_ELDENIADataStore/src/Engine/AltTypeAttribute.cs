using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// A type an object property may hold; with more than one, the stored XML names the type.
	/// </summary>
	[AttributeUsage(AttributeTargets.Property, AllowMultiple = true, Inherited = true)]
	public class AltTypeAttribute : Attribute
	{
		private Type m_type;

		public AltTypeAttribute(Type type)
		{
			m_type = type;
		}

		public Type Type { get { return m_type; } }
	}
}
