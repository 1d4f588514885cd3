namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Releases what an object holds (indexes, external IDs, owned children) when deleteTarget is
	/// removed.
	/// </summary>
	public interface IRemovable
	{
		void RemoveObjectHierarchy(DataObject deleteTarget);
	}
}
