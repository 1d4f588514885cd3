namespace ELDENIA.Arena3D.Design
{
  /// <summary>
  /// Defines a Vector Format
  /// </summary>
  public enum VectorFormatType
  {
    /// <summary>
    /// Comma Separated Digits with 2 decimals
    /// </summary>
		CommaDigits2 = 0,

    /// <summary>
    /// Vertical Bar separated digits with 'points' between X and Y.
    /// </summary>
		VLineDigitsA = 1,

    /// <summary>
    /// X and Y only, comma separated with 2 decimals.
    /// </summary>
		XY = 2
  }
}
