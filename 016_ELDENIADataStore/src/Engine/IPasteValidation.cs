namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Fixes up an object rendered from a transfer string once it is pasted under parent.
	/// </summary>
	public interface IPasteValidation
	{
		void ValidateRenderedObject(Serializable parent);
	}
}
