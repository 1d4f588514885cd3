namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// Edit mode of the loaded document. The 3D package names the writable mode also ReadWriteByUser, Editable,
	/// Modifiable and EditMode, and the read-only mode ReadMode.
	/// </summary>
	public enum EditMode
	{
		None, InitializeModel, ReadOnly, ReadWrite, ReadWriteByUser = ReadWrite, Editable = ReadWrite, Modifiable = ReadWrite,
		ReadMode = ReadOnly, EditMode = ReadWrite
	}
}
