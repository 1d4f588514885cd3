using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// The value a stored property takes when it is empty.
	/// </summary>
	[AttributeUsage(AttributeTargets.Property, AllowMultiple = false, Inherited = true)]
	public class DefaultValueAttribute : Attribute
	{
		private object m_defaultValue;

		public DefaultValueAttribute(object defaultValue)
		{
			m_defaultValue = defaultValue;
		}

		public object DefaultValue { get { return m_defaultValue; } }
	}
}
