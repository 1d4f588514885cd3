namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// A member of a document: its ID, name, owner and root, its users, and its removal.
	/// </summary>
	public interface IMember
	{
		string ID { get; }
		string Name { get; set; }
		object Owner { get; }
		object Root { get; }
		bool IsUsed { get; }
		string[] IsUsedBy { get; }
		void Remove();
	}
}
