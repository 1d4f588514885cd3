using System.Runtime.InteropServices;

namespace ELDENIA.Arena3D.Design
{
  /// <summary>
  /// Defines a Graphics Data Model Header property enumaration.
  /// </summary>
  [ComVisible( false )]
  public enum GraphicsDataModelHeaderPropertiesEnum
  {
    /// <summary>
    /// AppBuildNumberCreated - Indicates the build number when created.
    /// </summary>
    AppBuildNumberCreated = 0,

    /// <summary>
    /// AppBuildNumberModified - Indicates the build number when the file is last modified.
    /// </summary>
    AppBuildNumberModified = 1,
  }
}
