using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// The string holds XML, written as nodes rather than escaped text.
	/// </summary>
	[AttributeUsage(AttributeTargets.Property, AllowMultiple = false, Inherited = true)]
	public class XmlAttribute : Attribute
	{
	}
}
