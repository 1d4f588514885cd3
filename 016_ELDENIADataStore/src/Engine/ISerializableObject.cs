namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Property slots of a store object and their description.
	/// </summary>
	public interface ISerializableObject
	{
		TypePropertiesArray TypeProperties { get; }
		object[] Properties { get; }
		void SetProperty(int index, object value);
	}
}
