using System;

namespace ELDENIA.ADK.UI.ToolWindows
{
	/// <summary>
	/// The values a CustomEnumConverter offers for a property, in this order, instead of all members.
	/// </summary>
	[AttributeUsage(AttributeTargets.Property)]
	public class TypeConverterItemsAttribute : Attribute
	{
		private object[] m_items;

		public TypeConverterItemsAttribute(params object[] items)
		{
			m_items = items;
		}

		public object[] Items
		{
			get { return m_items; }
		}
	}
}
