namespace ELDENIA.Arena3D.Design
{
  /// <summary>
  /// Defines a Time Unit
  /// </summary>
  public enum TimeUnits
  {
    /// <summary>
    /// Seconds Unit
    /// </summary>
    Seconds = 0,

    /// <summary>
    /// Minutes Unit
    /// </summary>
    Minutes = 1,

    /// <summary>
    /// Hours Unit
    /// </summary>
    Hours = 2,

    /// <summary>
    /// Days Unit
    /// </summary>
    Days = 3
  }
}
