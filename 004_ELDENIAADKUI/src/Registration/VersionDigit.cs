namespace ELDENIA.ADK.UI.Registration
{
	/// <summary>
	/// How many leading digits of a VersionNumber are valid (VersionNumber.ValidDigit): None for no
	/// version at all, up to Revision for a full major.minor.build.revision.
	/// </summary>
	public enum VersionDigit
	{
		None = 0,
		Major = 1,
		Minor = 2,
		Build = 3,
		Revision = 4
	}
}
