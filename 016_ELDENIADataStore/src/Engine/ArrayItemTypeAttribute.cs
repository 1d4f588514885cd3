using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// A type of item a typed collection holds (element name = type name).
	/// </summary>
	[AttributeUsage(AttributeTargets.Class, AllowMultiple = true, Inherited = true)]
	public class ArrayItemTypeAttribute : Attribute
	{
		private Type m_itemType;

		public ArrayItemTypeAttribute(Type itemType)
		{
			m_itemType = itemType;
		}

		public Type ItemType { get { return m_itemType; } }
	}
}
