using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// The property's value must be unique in the scope. With GenerateValue a value that is taken
	/// is replaced by a generated one instead of being refused.
	/// </summary>
	[AttributeUsage(AttributeTargets.Property, AllowMultiple = false, Inherited = true)]
	public class UniquenessAttribute : Attribute
	{
		private Scope m_uniqueness;
		private bool m_canBeEmpty = true;
		private bool m_generateValue;

		public UniquenessAttribute(Scope uniqueness)
		{
			m_uniqueness = uniqueness;
		}

		public Scope Uniqueness { get { return m_uniqueness; } }

		public bool CanBeEmpty { get { return m_canBeEmpty; } set { m_canBeEmpty = value; } }

		public bool GenerateValue { get { return m_generateValue; } set { m_generateValue = value; } }
	}
}
