namespace ELDENIA.Arena3D.Design
{
  /// <summary>
  /// Defines a ResourceType.
  /// </summary>
  public enum ResourceType
  {
    /// <summary>
    /// A Bitmap ResourceType
    /// </summary>
    Bitmap = 1,

    /// <summary>
    /// A Mesh ResourceType
    /// </summary>
    Mesh = 2,

    /// <summary>
    /// Any other ResourceType
    /// </summary>
    Other = 3,

    /// <summary>
    /// No resource type
    /// </summary>
    None = 0,

    /// <summary>
    /// A group of resources
    /// </summary>
    Group = 4,
  }

}
