namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// The member at the top of a document, which finds the others by ID.
	/// </summary>
	public interface IRootMember : IMember
	{
		object GetObjectByID(string id);
	}
}
