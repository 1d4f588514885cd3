using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// The stored int is the object's index among the objects of its class (-1 until assigned).
	/// </summary>
	[AttributeUsage(AttributeTargets.Property, AllowMultiple = false, Inherited = true)]
	public class ClassIndexPropertyAttribute : Attribute
	{
	}
}
