namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// An object known to other documents by its external ID.
	/// </summary>
	public interface IExternalDataObject
	{
		string ExternalID { get; set; }
	}
}
