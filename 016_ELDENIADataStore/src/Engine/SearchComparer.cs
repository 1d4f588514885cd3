namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Accepts or rejects one property value in a search.
	/// </summary>
	public delegate bool SearchComparer(object property);
}
