using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// The stored string is the ID of another object of the document.
	/// </summary>
	[AttributeUsage(AttributeTargets.Property, AllowMultiple = false, Inherited = true)]
	public class ReferencePropertyAttribute : Attribute
	{
	}
}
