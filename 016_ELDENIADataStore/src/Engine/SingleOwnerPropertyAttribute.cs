using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// The owned object has this property as its only owner.
	/// </summary>
	[AttributeUsage(AttributeTargets.Property, AllowMultiple = false, Inherited = true)]
	public class SingleOwnerPropertyAttribute : Attribute
	{
	}
}
