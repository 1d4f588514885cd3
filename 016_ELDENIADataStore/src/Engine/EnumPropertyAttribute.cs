using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// A stored property of kind Enum.
	/// </summary>
	[AttributeUsage(AttributeTargets.Property, AllowMultiple = false, Inherited = true)]
	public class EnumPropertyAttribute : DataPropertyAttribute
	{
		public EnumPropertyAttribute(int index) : base(index)
		{
		}

		public override DataPropertyType Type { get { return DataPropertyType.Enum; } }
	}
}
