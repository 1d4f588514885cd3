namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// How an object read from a transfer string is pasted. Copy gives the pasted objects new
	/// values for their generated unique properties (names) where the old ones are taken.
	/// </summary>
	public enum RenderType
	{
		NonRendered = 0,
		Rendered = 1,
		Copy = 2,
	}
}
