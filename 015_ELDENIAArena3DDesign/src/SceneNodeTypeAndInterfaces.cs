using System;

using ELDENIA.DataStore.Engine;  

namespace ELDENIA.Arena3D.Design
{
  /// <summary>
  /// The type of scene node
  /// </summary>
  public enum SceneNodeType
  {
    /// <summary>
    /// Resource node
    /// </summary>
    Resource = 0,

    /// <summary>
    /// Transporter node
    /// </summary>
    Transporter = 1,

    /// <summary>
    /// Global variable node
    /// </summary>
    GlobalVariable = 2,

    /// <summary>
    /// Entity node
    /// </summary>
    Entity = 3,

    /// <summary>
    /// State node
    /// </summary>
    State = 4,

    /// <summary>
    /// Station node
    /// </summary>
    Station = 5,

    /// <summary>
    /// Style class kinds of the scene editor (018)
    /// </summary>
    ObjectSceneNodeTemplate = 6,
    RangeSceneNodeTemplate = 7,
    ResourceSceneNodeTemplate = 8,

  }

  /// <summary>
  /// Interface of SceneElement
  /// </summary>
	public interface ISceneElement
	{
    /// <summary>
    /// SceneElement Index
    /// </summary>
		int Index { get; set; }

    /// <summary>
    /// SceneElement Position
    /// </summary>
		Vector Position { get; set; }

    /// <summary>
    /// SceneElement Rotation
    /// </summary>
		Vector Rotation { get; set; } 
	}

  /// <summary>
  /// Interface of ScalableSceneElement
  /// </summary>
	public interface IScalableSceneElement : ISceneElement
	{
    /// <summary>
    /// ScaleableSceneElement Scale
    /// </summary>
		double Scale { get; set; }
	}

  /// <summary>
  /// Interface of GraphicResource
  /// </summary>
	public interface IGraphicResource : IScalableSceneElement
	{
    /// <summary>
    /// GraphicResource File Name
    /// </summary>
    string GetFileName();
	}


  /// <summary>
  /// Interface of Label
  /// </summary>
  public interface ILabel : IScalableSceneElement
  {
    /// <summary>
    /// Label caption
    /// </summary>
    string Text { get; set; }
  }
}
