using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
  /// <summary>
  /// Defines BackType
  /// </summary>
  public enum BackType
  {
    /// <summary>
    /// Sets a User Color
    /// </summary>
		UserColor,
    /// <summary>
    /// Sets a User Texture
    /// </summary>
		UserTexture,
    /// <summary>
    /// Sets a Nice Day Texture
    /// </summary>
		NiceDay,
    /// <summary>
    /// Sets a SunSet Texture
    /// </summary>
		SunSet,
    /// <summary>
    /// No background
    /// </summary>
		None,
    /// <summary>
    /// Gradient background
    /// </summary>
		Gradient,
  }

  /// <summary>
  /// Defines the CameraType
  /// </summary>
  public enum CameraType
  {
    /// <summary>
    /// Orthogonal based.
    /// </summary>
		Ortho,
    /// <summary>
    /// Perspective based
    /// </summary>
		Perspective
  }  


}
