namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// How a data property is stored: a primitive value, an owned object, an array of primitives,
	/// an enum value, or a primitive that is also a header value of the document.
	/// </summary>
	public enum DataPropertyType
	{
		Primitive = 0,
		Object = 1,
		Array = 2,
		Enum = 3,
		Header = 4,
	}
}
