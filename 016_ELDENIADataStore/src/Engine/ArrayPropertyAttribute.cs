using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// A stored property of kind Array.
	/// </summary>
	[AttributeUsage(AttributeTargets.Property, AllowMultiple = false, Inherited = true)]
	public class ArrayPropertyAttribute : DataPropertyAttribute
	{
		public ArrayPropertyAttribute(int index) : base(index)
		{
		}

		public override DataPropertyType Type { get { return DataPropertyType.Array; } }
	}
}
