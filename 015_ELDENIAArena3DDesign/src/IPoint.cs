namespace ELDENIA.Arena3D.Design
{
  /// <summary>
  /// A point of a scene (holding area points, ride points).
  /// </summary>
  public interface IPoint
  {
  }
}
