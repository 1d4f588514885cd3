using System;

namespace ELDENIA.Arena3D.Design
{
  /// <summary>
  /// Orientation Type
  /// </summary>
  public enum Orientation
  {
    /// <summary>
    /// Horizontal Orientation
    /// </summary>
    Horizontal,

    /// <summary>
    /// Vertical Orientation
    /// </summary>
    
		Vertical 

  }
  /// <summary>
  /// Container Interface
  /// </summary>
  public interface IContainer : IComponent
  {
    /// <summary>
    /// The splitter position expressed as a ratio of the container height/width.  
    /// </summary>
		double DistanceRatio { get; set; }

    /// <summary>
    /// The container's child components can be placed side-by-side (Vertical), or on top of each other (Horizontal).  
    /// </summary>
		ELDENIA.Arena3D.Design.Orientation Orientation { get; set; }

    /// <summary>
    /// Panel1 
    /// </summary>
		IPanel Panel1 { get; }

    /// <summary>
    /// Panel2
    /// </summary>
		IPanel Panel2 { get; }

		/// <summary>
		/// Creates a new child Panel object called Panel1
		/// </summary>
		/// <returns>the newly created Panel object</returns>
		new IPanel SetPanel1Panel();

		/// <summary>
		/// Creates a new child Panel object called Panel2
		/// </summary>
		/// <returns>the newly created Panel object</returns>
		new IPanel SetPanel2Panel();
  }
}
