namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// Edit mode of the loaded document.
	/// </summary>
	public enum EditMode
	{
		None, InitializeModel, ReadOnly, ReadWrite, ReadWriteByUser, Editable, Modifiable, ReadMode, EditMode
	}
}
