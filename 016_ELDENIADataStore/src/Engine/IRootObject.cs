namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// The root object of a document: owns the root serializer, checks the stored version on load
	/// and sets its header values before saving.
	/// </summary>
	public interface IRootObject
	{
		RootSerializer RootSerializer { get; }
		void CompareVersions();
		void HeaderValidation();
	}
}
