/*
 * Wraps a Transporter design object for property-grid editing and exposes whether it has a ride
 * point. Toggling the ride point edits the data directly, without the undo history. Any real
 * change is then announced by setting a DataAccess_ObjectModified state through the state service.
 */
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Extenders;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.VisualizationExtenders;
using ELDENIA.Arena3D.Design;
using System;
using System.ComponentModel;
using System.Drawing.Design;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
  /// <summary>
  /// Transporter Animated Object
  /// </summary>
  [PGWResourceFile("ELDENIA.Arena.UI.Visualization.DataProperties.PGWTransporter")]
  [PropertyWrapperClass("ELDENIA.Arena3D.Design.Transporter")]
  public class PGWTransporter : PGWAnimatedObject
  {
    /// <summary>
    /// Constructor
    /// </summary>
    /// <param name="bcObj">Business Class for this Animated Object</param>
    /// <param name="readOnly">is this a read only Animated Object</param>
    public PGWTransporter(BCTransporter bcObj, bool readOnly)
      : base(bcObj, readOnly)
    {
    }

    /// <summary>
    /// Property Grid Data object
    /// </summary>
    [Browsable(false)]
    private ELDENIA.Arena3D.Design.Transporter Data
    {
      // The cast throws InvalidCastException if the underlying data is not a Transporter.
      get { return (ELDENIA.Arena3D.Design.Transporter)(m_BCBaseObject.UnderlyingData); }
    }

    /// <summary>
    /// is there a Ride Point for this Transporter?
    /// </summary>
    [Category(PROPERTY_CATEGORY_BASIC)]
    public bool RidePoint
    {
      get
      {
        return !(Data.RidePoint == null);
      }
      set
      {
        // Setting the current value again does nothing and raises no notification; a newly created
        // ride point gets the fixed name RIDE_POINT_NAME.
        bool modified = false;
        if (value && Data.RidePoint == null)
        {
          Data.SetRidePoint();
          Data.RidePoint.Name = RIDE_POINT_NAME;
          modified = true;
        }
        else if (!value && Data.RidePoint != null)
        {
          Data.RemoveRidePoint();
          modified = true;
        }

        if (modified)
        {
          // The whole transporter business object is reported as edited, not just the ride point.
          ELDENIA.ADK.UI.States.DataAccess_ObjectModified state = new ELDENIA.ADK.UI.States.DataAccess_ObjectModified(m_BCBaseObject, ModificationType.Edit);
          ELDENIA.ADK.UI.Services.CStateServiceProvider.Instance.SetState(state);          
        }
      }
    }

    private const string STRUCTURE_PROPERTY_STATES = "States";
    private const string PROPERTY_CATEGORY_RIDERPOINT = "Ride Point";
    /// <summary>
    /// Text given to each ride point created by the RidePoint setter.
    /// </summary>
    private const string RIDE_POINT_NAME = "Ride Point";
  }
}
