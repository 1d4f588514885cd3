using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// The property keeps its own value on a clone (not copied from the original).
	/// </summary>
	[AttributeUsage(AttributeTargets.Property, AllowMultiple = false, Inherited = true)]
	public class NoClonePropertyAttribute : Attribute
	{
	}
}
