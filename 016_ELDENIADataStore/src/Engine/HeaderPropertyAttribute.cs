using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// A stored property of kind Header.
	/// </summary>
	[AttributeUsage(AttributeTargets.Property, AllowMultiple = false, Inherited = true)]
	public class HeaderPropertyAttribute : DataPropertyAttribute
	{
		public HeaderPropertyAttribute(int index) : base(index)
		{
		}

		public override DataPropertyType Type { get { return DataPropertyType.Header; } }
	}
}
