using System.Reflection;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// The object's external ID, known to other documents.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class ExternalProperty : DataProperty
	{
		public ExternalProperty(int index, string name, PropertyInfo info)
			: base(index, name, null, DataPropertyType.Primitive, info, Scope.External, true, true, true, null, false, false)
		{
		}
	}
}
