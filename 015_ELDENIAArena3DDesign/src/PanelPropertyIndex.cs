namespace ELDENIA.Arena3D.Design
{
  /// <summary>
  /// Property slots of Panel.
  /// </summary>
  public enum PanelPropertyIndex
  {
    Component = 3,
  }
}
