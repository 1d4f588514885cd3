namespace ELDENIA
{
	/// <summary>
	/// Read() of the program's hidden strings (Edgtr's edition markers, the DataStore container's
	/// property). The strings stay hidden here: Read returns the text as it is written, decoding
	/// nothing.
	/// </summary>
	public static class GlobalizationExtension
	{
		public static string Read(this string text)
		{
			return text;
		}
	}
}
