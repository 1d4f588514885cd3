using System.Reflection;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// The ID of another object of the document.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class ReferenceProperty : DataProperty
	{
		public ReferenceProperty(int index, string name, PropertyInfo info, bool canBeEmpty)
			: base(index, name, null, DataPropertyType.Primitive, info, Scope.None, !canBeEmpty, canBeEmpty, false, null, false, false)
		{
		}
	}
}
