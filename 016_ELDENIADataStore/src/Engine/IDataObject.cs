namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// A store object with an ID of its class prefix.
	/// </summary>
	public interface IDataObject
	{
		string IDPrefix { get; }
		void Remove();
	}
}
