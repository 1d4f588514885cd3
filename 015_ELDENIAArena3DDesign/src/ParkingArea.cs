using System;

using ELDENIA.DataStore.Engine;  

namespace ELDENIA.Arena3D.Design
{
  /// <summary>
  /// Defines a ParkingArea
  /// </summary>
	public class ParkingArea : HoldingArea
	{
    #region Class Properties

		/// <summary>
		/// ID Prefix - Returns "34"
		/// </summary>
		public new const string IdPrefix = "34";

    private static TypePropertiesArray m_TypeProperties;
    /// <summary>
    /// Type Properties Information - calls with GetTypeProperties - No special attributes are handled
    /// </summary>
    public new static TypePropertiesArray TypePropertiesInfo
    {
      get { return m_TypeProperties; }
    }

    static ParkingArea()
    {
      // Built once, tied to the "34" prefix; ParkingArea keeps its own table, hiding the one from
      // HoldingArea.
      m_TypeProperties =
        GetTypeProperties(typeof (ParkingArea),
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
    /// Returns "ParkingArea". Prefix for Display GUID and Display Name
    /// </summary>
    public override string SubClass
    {
      // This text is used as the prefix for the display GUID and display name of parking areas.
      get { return "ParkingArea"; }
    }

    /// <summary>
    /// ParkingArea color value (opaque red as ARGB)
    /// </summary>
    [DefaultValue( -65536 )]	
    public override int Color
    {
      // The override only forwards to the base property; it exists to carry the ParkingArea
      // default colour.
      get { return base.Color; }
      set { base.Color = value; }
    }


	}
}
