using System;
using System.Resources;

namespace ELDENIA.ADK.UI.ToolWindows
{
	/// <summary>
	/// Names the string table (resource base name, and a type of its assembly) that holds the display
	/// text of each enum member of a property, keyed by the member name.
	/// </summary>
	[AttributeUsage(AttributeTargets.Property)]
	public class TypeConverterResourceAttribute : Attribute
	{
		private string m_resourceName;
		private Type m_type;
		private ResourceManager m_resourceManager;

		public TypeConverterResourceAttribute(string resourceName, Type type)
		{
			m_resourceName = resourceName;
			m_type = type;
		}

		public ResourceManager ResourceManager
		{
			get
			{
				if (m_resourceManager == null)
					m_resourceManager = new ResourceManager(m_resourceName, m_type.Assembly);
				return m_resourceManager;
			}
		}
	}
}
