using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// A stored property of kind Object.
	/// </summary>
	[AttributeUsage(AttributeTargets.Property, AllowMultiple = false, Inherited = true)]
	public class ObjectPropertyAttribute : DataPropertyAttribute
	{
		public ObjectPropertyAttribute(int index) : base(index)
		{
		}

		public override DataPropertyType Type { get { return DataPropertyType.Object; } }
	}
}
