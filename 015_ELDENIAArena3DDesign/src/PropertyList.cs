namespace ELDENIA.Arena3D.Design
{
  /// <summary>
  /// Property slots of the design classes that address them by name.
  /// </summary>
  public static class PropertyList
  {
    public enum SceneNodeTemplate
    {
      IsDefault = 3,
      Name = 4,
      Type = 5,
      States = 6,
    }
  }
}
