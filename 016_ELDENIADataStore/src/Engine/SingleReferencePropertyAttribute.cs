using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// The property refers to one other object of the document.
	/// </summary>
	[AttributeUsage(AttributeTargets.Property, AllowMultiple = false, Inherited = true)]
	public class SingleReferencePropertyAttribute : Attribute
	{
	}
}
