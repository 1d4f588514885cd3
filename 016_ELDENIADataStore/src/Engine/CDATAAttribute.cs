using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// The string is written as a CDATA section.
	/// </summary>
	[AttributeUsage(AttributeTargets.Property, AllowMultiple = false, Inherited = true)]
	public class CDATAAttribute : Attribute
	{
	}
}
