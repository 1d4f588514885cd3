namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// A scope (collection, class or external list) in which a property value must be unique.
	/// </summary>
	public interface IUniqueness
	{
		bool IsObjectPropertyUnique(SerializableObject target, TypePropertiesArray typeProperties, int propertyIndex, object value, Comparer comparer);
		object GenerateUniqueValue(SerializableObject target, TypePropertiesArray typeProperties, int propertyIndex, object value, Comparer comparer);
	}
}
