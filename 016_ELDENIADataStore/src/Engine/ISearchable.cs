namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Finds the property slots whose value the comparer accepts.
	/// </summary>
	public interface ISearchable
	{
		ObjectPropertyInfo[] Search(SearchComparer comparer, bool returnFirst);
	}
}
