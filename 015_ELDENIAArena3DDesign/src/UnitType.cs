using System;

namespace ELDENIA.Arena3D.Design
{
  /// <summary>
  /// Type of Units
  /// </summary>
  public enum UnitType
  {
    /// <summary>
    /// Undefines a UnitType
    /// </summary>
    Undefined = 0,

    /// <summary>
    /// Define Kilometers 
    /// </summary>
    Kilometer = 1,

    /// <summary>
    /// Defines a Meters 
    /// </summary>
    Meter = 2,

    /// <summary>
    /// Defines Centimeters
    /// </summary>
    Centimeter = 3,

    /// <summary>
    /// Defines Miles
    /// </summary>
    Mile = 4,

    /// <summary>
    /// Defines Feets
    /// </summary>
    Feet = 5,

    /// <summary>
    /// Defines Inches
    /// </summary>
    Inch = 6,

    /// <summary>
    /// Defines Millimeters
    /// </summary>
    Millimeter = 7
  }
}
