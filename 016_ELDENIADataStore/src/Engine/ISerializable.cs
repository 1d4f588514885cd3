namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Building steps of a store object: set its root and parent, fill empty slots, hand out the
	/// init structure of the objects it owns.
	/// </summary>
	public interface ISerializable
	{
		InitStructure CreateOwnedObjectInitStructure();
		void Initialize(InitStructure init);
		void Validate();
	}
}
