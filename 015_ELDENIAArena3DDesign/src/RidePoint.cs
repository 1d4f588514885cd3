using System;

using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
  /// <summary>
  /// Defines a RidePoint.
  /// </summary>
  public class RidePoint : HoldingArea
  {
    #region Class Properties

    /// <summary>
    /// ID Prefix - Returns "51"
    /// </summary>
    public new const string IdPrefix = "51";

    private static TypePropertiesArray m_TypeProperties;
    /// <summary>
    /// Type Properties Information - calls with GetTypeProperties - No special attributes are handled
    /// </summary>
    public new static TypePropertiesArray TypePropertiesInfo
    {
      get { return m_TypeProperties; }
    }

    static RidePoint()
    {
      // Built once for RidePoint with the "51" prefix, separate from the table of its HoldingArea
      // base.
      m_TypeProperties =
       GetTypeProperties(typeof(RidePoint),
                         IdPrefix);
    }
    #endregion

    /// <summary>
    /// Type Properties - calls with TypePropertiesInfo
    /// </summary>
    protected override TypePropertiesArray TypeProperties
    {
      get { return m_TypeProperties; }
    }

    /// <summary>
    /// Class ID - calls with IdPrefix
    /// </summary>
    protected override string ClassID
    {
      get { return IdPrefix; }
    }

    /// <summary>
    /// Returns "RidePoint". Prefix for Display GUID and Display Name
    /// </summary>
    public override string SubClass
    {
      // This text is used as the prefix for the display GUID and display name of ride points.
      get { return "RidePoint"; }
    }

  }
}
