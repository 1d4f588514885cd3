using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// The stored string is the object's external ID, registered in the document's external object list.
	/// </summary>
	[AttributeUsage(AttributeTargets.Property, AllowMultiple = false, Inherited = true)]
	public class ExternalPropertyAttribute : Attribute
	{
	}
}
