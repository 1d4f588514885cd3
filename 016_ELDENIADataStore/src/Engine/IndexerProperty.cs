using System.Reflection;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// The object's ID, always in slot Id.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class IndexerProperty : DataProperty
	{
		public const int Id = 0;

		public IndexerProperty(string name, PropertyInfo info)
			: base(Id, name, null, DataPropertyType.Primitive, info, Scope.None, true, true, false, null, false, false)
		{
		}
	}
}
