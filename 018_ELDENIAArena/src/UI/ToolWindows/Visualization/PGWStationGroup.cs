/*
 * Shows a VDCStationGroup in a property grid as a read-only Name under Basic, reached through the
 * BCStationGroup business object passed to the constructor.
 */
using System.ComponentModel;
using ELDENIA.Arena.Logic;


namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
   [ADK.UI.ToolWindows.PGWResourceFile("ELDENIA.Arena.UI.Visualization.DataProperties.PGWStationGroup")]
   [ADK.UI.Registration.PropertyWrapperClass("ELDENIA.Arena.Logic.VDCStationGroup")]
   public class PGWStationGroup : ADK.UI.ToolWindows.PGWBase
   {
      #region Constructors

      public PGWStationGroup(BCStationGroup bcStationGroup, bool readOnly)
         : base(bcStationGroup, readOnly)
      {
      }

      #endregion

      #region Public Properties

      [Browsable(false)]
      public override string HelpTopic
      {
         get { return "Station.htm"; }
      }

      #endregion

      #region Public Properties

      [Category("Basic")]
      public string Name
      {
         get { return Data.Name; }
      }

      #endregion

      /// <summary>
      /// Casts m_BCBaseObject to BCStationGroup on each access, so the wrapper must be built around
      /// a BCStationGroup; Name has no setter, so nothing here is editable.
      /// </summary>
      private VDCStationGroup Data
      {
         get
         {
            return ((BCStationGroup)this.m_BCBaseObject).Data;
         }
      }
   }
}
