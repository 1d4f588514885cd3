using System;

namespace ELDENIA.Arena3D.Design
{
  /// <summary>
  /// Control Interface
  /// </summary>
  public interface IControl : IComponent
  {
    /// <summary>
    /// Control Expressions
    /// </summary>
		string[] Expressions { get; set; } 

    /// <summary>
    /// Control Index
    /// </summary>
    int Index { get; set; }

    /// <summary>
    /// Control Name
    /// </summary>
    string Name { get; set; }

    /// <summary>
    /// Control PropertyBag
    /// </summary>
    string PropertyBag { get; set; } 

    /// <summary>
    /// Control Type
    /// </summary>
    string Type { get; set; }
  }
}
