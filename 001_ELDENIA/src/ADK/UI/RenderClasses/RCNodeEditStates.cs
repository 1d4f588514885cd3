namespace ELDENIA.ADK.UI.RenderClasses
{
	/// <summary>
	/// Where a tree node stands in editing: as loaded, just inserted, or renamed.
	/// </summary>
	public enum RCNodeEditStates
	{
		Normal,
		Inserted,
		Renamed
	}
}
