namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Editing on a clone: create the clone, then commit (update and discard) or discard it.
	/// </summary>
	public interface ICloneable
	{
		ICloneable Original { get; }
		ICloneable Clone { get; }
		ICloneable Create(string cloneRootID, Serializable parent);
		void Commit();
		void Update();
		void Discard();
		void ResetProperties();
		void ResetObjectHierarchy();
	}
}
