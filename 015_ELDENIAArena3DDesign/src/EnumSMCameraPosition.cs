namespace ELDENIA.Arena3D.Design
{
  /// <summary>
  /// Where the snapshot camera looks at a mesh from (003 C3DSnapshotMaker, 018 thumbnails).
  /// </summary>
  public enum EnumSMCameraPosition
  {
    /// <summary>
    /// From the front
    /// </summary>
    Front = 0,

    /// <summary>
    /// From the front, below and left
    /// </summary>
    fbl = 1,
  }
}
