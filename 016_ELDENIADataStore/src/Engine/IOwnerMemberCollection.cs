namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// A collection that owns its members and removes them.
	/// </summary>
	public interface IOwnerMemberCollection
	{
		void Remove(DataObject member);
	}
}
