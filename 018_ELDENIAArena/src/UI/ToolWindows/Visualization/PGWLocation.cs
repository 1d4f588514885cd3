/*
 * Specializes the scene-node property-grid editor for a Location held in a scene's Stations list.
 * Its history path is "Station" followed by the station's index, found by matching IDs, so undo
 * and redo reach the station by its position in the collection. Renames are undoable; after each
 * do or undo they post a modification state for every connector that lists the location as in use.
 * Color is stored as an ARGB integer and is also undoable, while Position is handed straight to
 * the business object. Rotation is hidden from the grid.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.TypeConverters;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena3D.Design;
using Color=System.Drawing.Color;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
    [PGWResourceFile("ELDENIA.Arena.UI.Visualization.DataProperties.PGWLocation")]
    [PropertyWrapperClass(dataClassName: "ELDENIA.Arena3D.Design.Station")]
    public class PGWLocation : PGWEditorBase
    {
        #region Constants and Fields

        public const string PROPERTY_COLOR = "Color";

        #endregion

        #region Constructors and Destructors

        public PGWLocation(BCLocation bcLocation, bool readOnly)
            : base(bcLocation, readOnly)
        {
            // Hides the inherited Rotation descriptor, so stations show no rotation in the grid.
            PropertyDescriptors[PGWLocation.PROPERTY_ROTATION].HideFlag = true;
        }

        #endregion

        #region IActionHistoryContext Members

        public override ActionHistoryPath GetRootPath()
        {
            // Assumes the location's owner is a Scene; any other owner makes this cast throw.
            var scene = (Scene)Data.Owner;
            for (int i = 0; i < scene.Stations.Count; i++)
            {
                Station station = scene.Stations[i];
                string index = Data.ID;
                // Matching is by ID, not by name, so the path stays valid across renames but
                // changes if stations are reordered.
                if (index == station.ID)
                    return GetRootPath(i);
            }
            // A location whose ID is in no station yields null, which the history then carries as
            // the path.
            return null;
        }

        /// <summary>
        /// Builds the two-segment path read back by ParseCollectionIndexFromPath. Example: index 2
        /// gives "Station" then "2".
        /// </summary>
        public static ActionHistoryPath GetRootPath(int collectionIndex)
        {
            ActionHistoryPath root = new ActionHistoryPath("Station");
            root.SetNext(new ActionHistoryPath(collectionIndex.ToString()));
            return root;
        }

        /// <summary>
        /// The instance form keeps the requested name as is; the scene-aware static overload below
        /// is the one that searches for a free name.
        /// </summary>
        protected override string GetUniqueName(string baseName, int index)
        {
            return baseName;
        }

        /// <summary>
        /// Appends an increasing number until no station matches, ignoring case. Example: with
        /// "Gate" and "gate 1" present, "Gate" tries "Gate", then "Gate 1", and returns "Gate 2".
        /// </summary>
        public static string GetUniqueName(Scene scene, string baseName, int index)
        {
            string newName = index > 0 ? string.Format("{0} {1}", baseName, index) : baseName;
            foreach (Station station in scene.Stations)
            {
                if (string.Compare(newName, station.Name, true) == 0)
                {
                    index++;
                    return GetUniqueName(scene, baseName, index);
                }
            }
            return newName;
        }

        #endregion

        #region Private Methods
	
	/// <summary>
	/// Tells each connector that uses this location that its Name changed, so anything showing the
	/// connector can pick up the new station name.
	/// </summary>
	private static void NotifyNameChangeToBoundConnectors(Location location)
        {
            // Unused locations are skipped, and no service lookup is done for them.
            if (location == null || !location.IsUsed)
                return;
            try
            {
                var service = CDataAccessServiceProvider.Instance;
                foreach (string connectorID in location.IsUsedBy)
                {
                    Connector connector = null;
                    try
                    {
                        var id = connectorID;
                        // A lookup that throws is treated as a missing connector and skipped, so
                        // one bad ID does not stop the rest.
                        connector = ((DataAccessPort)service.DocumentPort).DocumentRoot.GetObjectByID(id) as Connector;
                    }
                    catch
                    {
                        connector = null;
                    }
                    if (connector != null)
                    {
                        var bcConnector = service.CreateBusinessClass(connector);
                        if (bcConnector != null)
                        {
                            // OwnData with ChangedProperty Name marks only the connector's own
                            // data as changed.
                            var state = new DataAccess_ObjectModified(bcConnector, ModificationType.OwnData);
                            state.ChangedProperty = PGWLocation.PROPERTY_NAME;
                            CStateServiceProvider.Instance.SetState(state);
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                // Errors outside the per-connector lookup are reported, and the remaining
                // connectors are not processed.
                CReports.ReportError(ex);
            }
        }
        #endregion

        #region Properties

        [Browsable(false)]
        public override string HelpTopic
        {
            get { return "Station.htm"; }
        }

        [Browsable(false)]
        public Location Data
        {
            // A direct cast, so it throws if the wrapped data is not a Location.
            get { return (Location)(m_BCBaseObject.UnderlyingData); }
        }

        [TypeConverter(typeof(StationNamePropertyConverter))]
        [Category("Basic")]
        public override string Name
        {
            get { return SceneNodeData.Name; }
            set
            {
                if (string.IsNullOrWhiteSpace(value))
                    return;
                var oldVal = Name;
                // This calls the instance GetUniqueName, which returns the name unchanged.
                var newName = GetUniqueName(value);

                var path = GetRootPath();
                History.DoAction(s =>
                                     {
                                         var context = (PGWLocation)GetContextByRootPath(path);
                                         if (context != null)
                                         {
                                             var leadData = context.Data;
                                             leadData.Name = newName;
                                             // VrlAndPropertyGrid is passed through to the
                                             // published state, unlike the base rename, which uses
                                             // the default modification type.
                                             context.OnPropertyChanged(new PropertyChangedArgs(PGWLocation.PROPERTY_NAME, ModificationType.VrlAndPropertyGrid));
                                             context.OnNameChanged();
                                             // Runs on both do and undo, so connectors also see
                                             // the restored name.
                                             NotifyNameChangeToBoundConnectors(leadData);
                                             return true;
                                         }
                                         return false;
                                     }, s =>
                                            {
                                                var context = (PGWLocation)GetContextByRootPath(path);
                                                if (context != null)
                                                {
                                                    var leadData = context.Data;
                                                    leadData.Name = oldVal;
                                                    context.OnPropertyChanged(new PropertyChangedArgs(PGWLocation.PROPERTY_NAME, ModificationType.VrlAndPropertyGrid));
                                                    context.OnNameChanged();
                                                    NotifyNameChangeToBoundConnectors(leadData);
                                                    return true;
                                                }
                                                return false;
                                            });
            }
        }

        [Category("Layout")]
        public override Vector Position
        {
            get { return base.Position; }
            set
            {
                // No history entry is made here. Null values and objects that are not BCLocation
                // are ignored.
                var bcLocation = m_BCBaseObject as BCLocation;
                if (bcLocation != null && value != null)
                {
                    bcLocation.UpdatePositionInScene(value.Clone()); // must set a clone; otherwise, the VRL will not be updated
                }
            }
        }

        [Category("Layout")]
        public Color Color
        {
            get
            {
                // The stored integer is treated as ARGB, so alpha is kept through the round trip.
                return Color.FromArgb(Data.Color);
            }
            set
            {
                // Saved as the raw integer, so undo restores the exact stored value.
                var oldVal = Data.Color;

                var path = GetRootPath();
                History.DoAction(s =>
                                     {
                                         var context = (PGWLocation)GetContextByRootPath(path);
                                         if (context != null)
                                         {
                                             var leadData = context.Data;
                                             leadData.Color = value.ToArgb();
                                             context.OnPropertyChanged(new PropertyChangedArgs(PGWLocation.PROPERTY_COLOR));
                                             return true;
                                         }
                                         return false;
                                     }, s =>
                                            {
                                                var context = (PGWLocation)GetContextByRootPath(path);
                                                if (context != null)
                                                {
                                                    var leadData = context.Data;
                                                    leadData.Color = oldVal;
                                                    context.OnPropertyChanged(new PropertyChangedArgs(PGWLocation.PROPERTY_COLOR));
                                                    return true;
                                                }
                                                return false;
                                            });
            }
        }

        #endregion
    }
}
