namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// Which image list an explorer tree uses for its icons.
	/// </summary>
	public enum IconDisplayFormat
	{
		ImageList16, ImageList24, ImageList32, ImageList, Icon, Small, Cropped
	}
}
