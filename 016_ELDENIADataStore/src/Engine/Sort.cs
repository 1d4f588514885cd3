namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Sort order of MemberCollection.SortBy.
	/// </summary>
	public enum Sort
	{
		Ascending = 0,
		Descending = 1,
	}
}
