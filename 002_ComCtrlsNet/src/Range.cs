namespace ComCtrlsNet
{
	/// <summary>
	/// A pair of trackbar values: the one value of a single tracker, or both ends of a range.
	/// </summary>
	public struct Range
	{
		public int Value1;
		public int Value2;
	}
}
