using System;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// The object's ID: stored in slot IndexerProperty.Id under the element name "ID".
	/// </summary>
	[AttributeUsage(AttributeTargets.Property, AllowMultiple = false, Inherited = true)]
	public class IndexerPropertyAttribute : DataPropertyAttribute
	{
		public IndexerPropertyAttribute() : base(IndexerProperty.Id)
		{
			PropertyName = "ID";
		}
	}
}
