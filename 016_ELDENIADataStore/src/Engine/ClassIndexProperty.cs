using System.Reflection;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// The object's index among the objects of its class; -1 until the root serializer assigns one.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class ClassIndexProperty : DataProperty
	{
		public ClassIndexProperty(int index, string name, PropertyInfo info)
			: base(index, name, null, DataPropertyType.Primitive, info, Scope.None, true, true, false, -1, false, false)
		{
		}
	}
}
