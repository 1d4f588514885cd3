namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Header keys every document has; the lower-case name is the key (e.g. "omversion").
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public enum CommonHeaderPropertiesEnum
	{
		OMVersion = 0,
		OMBuildNumber = 1,
		MinAppVersion = 2,
		DocumentID = 3,
	}
}
