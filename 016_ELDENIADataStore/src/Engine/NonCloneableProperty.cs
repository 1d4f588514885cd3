using System.Reflection;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// A property that clones do not copy from their original.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class NonCloneableProperty : DataProperty
	{
		public NonCloneableProperty(int index, string name, DataPropertyType type, PropertyInfo info, bool validate, object defaultValue)
			: base(index, name, null, type, info, Scope.None, validate, true, false, defaultValue, false, false)
		{
		}
	}
}
