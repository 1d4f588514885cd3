/*
 * Exposes a scene connector (route) to a property grid. PGWConnector wraps the Connector held by a
 * BCConnector and shows its name, end stations, colour, line pattern and points. Every edit goes
 * through History.DoAction as a do/undo pair of delegates. Each delegate captures a root path,
 * made of the "Route" segment plus the connector's index in the scene's Routes, and finds the
 * wrapper again through GetContextByRootPath, so undo reaches the route by its position rather
 * than through the object that made the edit. The point list can be saved and restored as an XML
 * snapshot. ConnectorPointsList and PointsEnumerator adapt the points for a collection editor, and
 * StationListConverter fills the station dropdowns from GetStationList.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Text;
using System.Xml;
using ELDENIA.Arena.UI;
using ELDENIA.Arena.UI.Dialogs.Visualization;
using ELDENIA.Arena.UI.TreeViews;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.ToolWindows.Visualization;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.Arena.UI.Visualization.Dialogs;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena3D.Design.Attributes;
using ELDENIA.DataStore.Common;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
    [PropertyWrapperClass("ELDENIA.Arena3D.Design.Route")]
    [PGWResourceFile("ELDENIA.Arena.UI.Visualization.DataProperties.PGWConnector")]
    public class PGWConnector : PGWEditorBase, IPGWPointCollectionOwner, ISnapshotState
    {
        #region Const

        /// <summary>
        /// Used both as the Points property name and as the change name raised after a snapshot
        /// restore, so property listeners see a single name for point changes.
        /// </summary>
        const string STRUCTURE_PROPERTY_POINTS = "Points";

        public const string PROPERTY_COLOR = "Color";
        public const string PROPERTY_LINE_PATTERN = "LinePatternBitmapFile";
        public const string PROPERTY_LINE_PATTERN_WIDTH = "LinePatternWidth";
        public const string PROPERTY_LINE_PATTERN_OFFSET = "LinePatternOffset";
        public const string PROPERTY_STATION_FROM = "StationFrom";
        public const string PROPERTY_STATION_TO = "StationTo";
        public const string PROPERTY_POINTS = STRUCTURE_PROPERTY_POINTS;
        /// <summary>
        /// Raised after a single point or element is moved, whichever method moved it.
        /// </summary>
        public const string PROPERTY_ELEMENT_POSITION = "ELEMENT_POSITION";

        /// <summary>
        /// Element names of the snapshot XML. The reader in the Snapshot setter expects them in the
        /// same nesting and order as the writer produces them.
        /// </summary>
        const string ELEMENT_PATH = "Path";
        const string ELEMENT_POINTS = "Points";
        const string ELEMENT_POINT = "Point";
        const string ELEMENT_INDEX = "Index";
        const string ELEMENT_POSITION = "Position";
		const string ELEMENT_ROTATION = "Rotation";

        #endregion

        public PGWConnector(ELDENIA.Arena.Logic.BCConnector bcObj, bool readOnly)
            : base(bcObj, readOnly)
        {
            // The name is shown but cannot be edited in the grid.
            PropertyDescriptors[PROPERTY_NAME].ReadOnlyFlag = true;
            // The width and offset rows only mean something when a pattern bitmap is set; the
            // LinePatternBitmapFile setter toggles them again whenever the bitmap changes.
            if (this.Data.LinePatternBitmap == null)
            {
                PropertyDescriptors[PROPERTY_LINE_PATTERN_WIDTH].HideFlag = true;
                PropertyDescriptors[PROPERTY_LINE_PATTERN_OFFSET].HideFlag = true;
            }
            // Position and Rotation rows are hidden for every connector, regardless of its data.
            PropertyDescriptors["Position"].HideFlag = true;
            PropertyDescriptors["Rotation"].HideFlag = true;
        }

        [Browsable(false)]
        public override string HelpTopic { get { return "Path.htm"; } }

        [Browsable(false)]
        public ELDENIA.Arena3D.Design.Connector Data { get { return (ELDENIA.Arena3D.Design.Connector)m_BCBaseObject.UnderlyingData; } }

        /// <summary>
        /// Finds a scene element by its Index with a linear scan of ToArray(). It returns the first
        /// match, or null when no element has that Index.
        /// </summary>
        protected static ELDENIA.Arena3D.Design.ISceneElement GetElementByID(ELDENIA.Arena3D.Design.Connector omConnector, int elementID)
        {
            // ToArray() is called once per lookup, so each call costs one pass over all elements.
            foreach (ELDENIA.Arena3D.Design.ISceneElement element in omConnector.ToArray())
            {
                if (element.Index == elementID)
                {
                    return element;
                }
            }
            return null;
        }

        /// <summary>
        /// Moves one element of this connector to newPosition through the undo history. The old
        /// position is looked up first, and nothing is recorded when it cannot be found.
        /// </summary>
        public bool ActionElementPosition(int elementID, ELDENIA.Arena3D.Design.Vector newPosition)
        {
            ELDENIA.Arena3D.Design.Vector oldPosition = ELDENIA.Arena3D.Design.Vector.Empty;

            // An elementID of 0 is never looked up, so oldPosition stays Empty and no action is
            // recorded.
            if (elementID != 0)
            {
                ELDENIA.Arena3D.Design.ISceneElement tElement = GetElementByID(this.Data, elementID);

                if (tElement != null)
                {
                    // A clone is stored, not the live Position object, so the undo delegate
                    // restores the position as it was at this moment.
                    oldPosition = tElement.Position.Clone();
                }
            }

            // Vector.Empty doubles as "not found". An element whose current position equals
            // Vector.Empty is therefore treated the same as a missing one, and no action is
            // recorded for it.
            if (oldPosition != ELDENIA.Arena3D.Design.Vector.Empty)
            {
                ActionHistoryPath path = GetRootPath();

                // Both delegates look up the wrapper again and then the element again by Index, so
                // they act on whatever object currently sits at that route index and element
                // Index.
                History.DoAction(
                    delegate(ActionState s)
                    {
                        PGWConnector ctx = (PGWConnector)GetContextByRootPath(path);
                        if (ctx != null)
                        {
                            ELDENIA.Arena3D.Design.Connector omConnector = ctx.Data;

                            if (elementID != 0)
                            {
                                ELDENIA.Arena3D.Design.ISceneElement tElement = GetElementByID(omConnector, elementID);

                                if (tElement != null)
                                {
                                    // A clone of newPosition is assigned, so redoing the action
                                    // sets the same value again even if the caller later changes
                                    // its vector.
                                    tElement.Position = newPosition.Clone();
                                    ctx.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_ELEMENT_POSITION));
                                    return true;
                                }
                            }
                        }
                        return false;
                    }, delegate(ActionState s)
                    {
                        PGWConnector ctx = (PGWConnector)GetContextByRootPath(path);
                        if (ctx != null)
                        {
                            ELDENIA.Arena3D.Design.Connector omConnector = ctx.Data;

                            if (elementID != 0)
                            {
                                ELDENIA.Arena3D.Design.ISceneElement tElement = GetElementByID(omConnector, elementID);

                                if (tElement != null)
                                {
                                    // Undo writes back the clone taken before the action was
                                    // recorded, and raises the same property change as the do
                                    // step.
                                    tElement.Position = oldPosition.Clone();
                                    ctx.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_ELEMENT_POSITION));
                                    return true;
                                }
                            }
                        }
                        return false;
                    }
                );
            }

            return false;
        }

        /// <summary>
        /// Puts the last point at the destination station's position, stored relative to the
        /// connector origin. The position argument is not read here. IgnoreVrlUpdate suppresses
        /// updates while the change is made when updateVRL is false, and is reset to false
        /// afterwards.
        /// </summary>
        public void SetLastPointPosition(ELDENIA.Arena3D.Design.Vector position, bool updateVRL)
        {
            ((ELDENIA.Arena.Logic.BCSceneObjectBase)this.m_BCBaseObject).IgnoreVrlUpdate = !updateVRL;
            ELDENIA.Arena3D.Design.Location location = this.Data.ToLocation;
            if (location != null)
            {
                if (this.Data.Points.Count > 0)
                {
                    // Points are stored relative to Data.Position. For example, origin (10,0,0)
                    // and station (15,2,0) give a last point of (5,2,0). Nothing happens if there
                    // is no destination station or no points.
                    this.Data.Points[this.Data.Points.Count - 1].Position = location.Position - this.Data.Position;
                    OnPropertyChanged(new PropertyChangedArgs(PROPERTY_ELEMENT_POSITION));
                }
            }
            ((ELDENIA.Arena.Logic.BCSceneObjectBase)this.m_BCBaseObject).IgnoreVrlUpdate = false;
        }

        /// <summary>
        /// Moves the connector origin onto the source station and shifts the other points so their
        /// absolute positions stay the same. As in SetLastPointPosition, the position argument is
        /// unused and IgnoreVrlUpdate frames the change.
        /// </summary>
        public void SetFirstPointPosition(ELDENIA.Arena3D.Design.Vector position, bool updateVRL)
        {
            ((ELDENIA.Arena.Logic.BCSceneObjectBase)this.m_BCBaseObject).IgnoreVrlUpdate = !updateVRL;
            ELDENIA.Arena3D.Design.Location location = this.Data.FromLocation;
            if (location != null)
            {
                if (this.Data.Points.Count > 0)
                {
                    // The difference is taken before the origin moves. For example, moving the
                    // origin from (0,0,0) to (2,1,0) gives a difference of (2,1,0), and a point
                    // stored at (5,0,0) becomes (3,-1,0), which is still absolute (5,0,0).
                    ELDENIA.Arena3D.Design.Vector diffPosition = (location.Position - this.Data.Position);
                    this.Data.Position = location.Position.Clone();
                    // The loop starts at 1, so point 0 keeps its relative value and moves together
                    // with the new origin.
                    for (int i = 1; i < this.Data.Points.Count; i++)
                    {
                        ELDENIA.Arena3D.Design.Point arenaPoint = this.Data.Points[i];
                        arenaPoint.Position = arenaPoint.Position - diffPosition;
                    }
                    OnPropertyChanged(new PropertyChangedArgs(PROPERTY_ELEMENT_POSITION));
                }
            }
            ((ELDENIA.Arena.Logic.BCSceneObjectBase)this.m_BCBaseObject).IgnoreVrlUpdate = false;
        }

        /// <summary>
        /// Builds the history path from this connector's position in the owning scene's Routes,
        /// matched by ID. It returns null when the connector is not in that list. The owner cast
        /// throws if Data.Owner is not a Scene.
        /// </summary>
        public override ActionHistoryPath GetRootPath()
        {
            ELDENIA.Arena3D.Design.Scene ssm = (ELDENIA.Arena3D.Design.Scene)this.Data.Owner;

            // The path uses the list index, so inserting or removing an earlier route changes
            // which route a recorded path refers to.
            for (int i = 0; i < ssm.Routes.Count; i++)
            {
                ELDENIA.Arena3D.Design.Connector connector = ssm.Routes[i];
                if (this.Data.ID == connector.ID)
                {
                    return GetRootPath(i);
                }
            }
            return null;
        }

        /// <summary>
        /// The path has two segments: the fixed "Route" segment followed by the index as text. For
        /// example, index 3 gives "Route" then "3".
        /// </summary>
        public static ActionHistoryPath GetRootPath(int collectionIndex)
        {
            ActionHistoryPath path = new ActionHistoryPath("Route");
            path.SetNext(new ActionHistoryPath(collectionIndex.ToString()));
            return path;
        }

        protected override string GetUniqueName(string baseName, int index)
        {
            ELDENIA.Arena3D.Design.Scene scene = (ELDENIA.Arena3D.Design.Scene)Data.Owner;
            return GetUniqueName(scene, Data, baseName, index);
        }

        static string GetUniqueName(ELDENIA.Arena3D.Design.Scene scene, ELDENIA.Arena3D.Design.Connector connector, string baseName, int index)
        {
            // Index 0 gives the bare base name; any higher index is appended after a space, so
            // "Route" with index 2 becomes "Route 2".
            string name = index > 0 ? string.Format("{0} {1}", baseName, index) : baseName;

            // Uniqueness is only checked when the connector is null or a Route. Any other
            // connector type gets the first candidate name back unchecked.
            if ((connector == null) || (connector is ELDENIA.Arena3D.Design.Route))
            {
                if (!scene.IsRouteNameUnique((ELDENIA.Arena3D.Design.Route)connector, name))
                {
                    // Retries with the next index until the scene reports the name as unique. For
                    // example, if "Route" and "Route 1" are taken, a start at 0 returns "Route 2".
                    // Each retry adds one level of recursion.
                    index++;
                    return GetUniqueName(scene, connector, baseName, index);
                }
            }

            return name;
        }

        /// <summary>
        /// This overload passes no connector, so a name for a route that is not yet in the scene is
        /// checked against all existing routes.
        /// </summary>
        public static string GetUniqueName(ELDENIA.Arena3D.Design.Scene scene, string baseName, int index)
        {
            return GetUniqueName(scene, null, baseName, index);
        }

        protected override void OnPropertyChanged(System.ComponentModel.PropertyDescriptor propertyDescriptor, System.ComponentModel.PropertyDescriptor parentPropertyDescriptor)
        {
            // Only changes reported for the Points descriptor are passed on, as a plain Points
            // change. Changes to any other descriptor are not raised by this override.
            if (propertyDescriptor != null && propertyDescriptor.Name == PROPERTY_POINTS)
            {
                this.OnPropertyChanged(PROPERTY_POINTS);
            }
        }

        [Category("Basic")]
        public override string Name { get { return Data.GetName(); } }

        /// <summary>
        /// Shows the source station's name, or an empty string when the connector has no source
        /// location. There is no setter, so the dropdown only displays the station.
        /// </summary>
        [Category("Basic")]
        [TypeConverter(typeof(StationListConverter))]
        public string StationFrom { get { return this.Data.FromLocation != null ? this.Data.FromLocation.Name : ""; } }

        /// <summary>
        /// Same as StationFrom, but for the destination location.
        /// </summary>
        [Category("Basic")]
        [TypeConverter(typeof(StationListConverter))]
        public string StationTo { get { return this.Data.ToLocation != null ? this.Data.ToLocation.Name : ""; } }

        /// <summary>
        /// Stored in the data as an ARGB integer and turned into a Color on every read.
        /// </summary>
        [Category("Layout")]
        public Color Color
        {
            get
            {
                return Color.FromArgb(this.Data.Color);
            }
            set
            {
                // The previous ARGB value is captured before the action, so undo restores exactly
                // that integer.
                int oldVal = this.Data.Color;
                ActionHistoryPath path = GetRootPath();
                History.DoAction(
                    delegate(ActionState s)
                    {
                        PGWConnector route = (PGWConnector)GetContextByRootPath(path);
                        if (route != null)
                        {
                            ELDENIA.Arena3D.Design.Connector data = route.Data;
                            data.Color = value.ToArgb();
                            route.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_COLOR));
                            return true;
                        }
                        return false;
                    }, delegate(ActionState s)
                    {
                        PGWConnector route = (PGWConnector)GetContextByRootPath(path);
                        if (route != null)
                        {
                            ELDENIA.Arena3D.Design.Connector data = route.Data;
                            data.Color = oldVal;
                            route.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_COLOR));
                            return true;
                        }
                        return false;
                    }
                );
            }
        }

        /// <summary>
        /// The setter accepts three special entries (browse folders, browse library, none) matched
        /// by exact string. Any other value is taken as the name of a graphic resource already in
        /// the library.
        /// </summary>
        [Category("Line Pattern")]
        [TypeConverter(typeof(ELDENIA.Arena.UI.Visualization.LibraryFileWithNoneConverter))]
        [LibraryFileConverterParameters(ResourceType.Bitmap, true, new string[] { ".png", ".bmp", ".jpg", ".jpeg"})]
        public string LinePatternBitmapFile
        {
            get
            {
                return (this.Data.LinePatternBitmap != null) ? this.Data.LinePatternBitmap.Name : null;
            }
            set
            {
                string newResFileID = null;
                // Opens the image file editor. A null result means the edit was cancelled and
                // nothing is recorded. An empty result clears the pattern.
                if (value == "<Browse folders...>")
                {
                    HistorySnapshotUITypeEditor.EditValueProvider provider = new HistorySnapshotUITypeEditor.EditValueProvider(PROPERTY_LINE_PATTERN);
                    ELDENIA.Arena.UI.Visualization.Dialogs.TwoDimensionalImageFileNameEditor editor = new ELDENIA.Arena.UI.Visualization.Dialogs.TwoDimensionalImageFileNameEditor();
                    object edited = editor.EditValue(provider, provider, null);
                    if (edited == null)
                    {
                        return;
                    }

                    value = edited as string;
                    if (string.IsNullOrEmpty(value))
                    {
                        newResFileID = null;
                    }
                    else
                    {
                        System.IO.FileInfo file = new System.IO.FileInfo(value);
                        if (!file.Exists)
                        {
                            throw new Exception(string.Format("Source file '{0}' doesn't exist.", value));
                        }

                        // The extension is lower-cased before it is compared with the supported
                        // list, so ".PNG" and ".png" are treated alike. A missing file or an
                        // unsupported extension throws before any history action is recorded.
                        string fileExtesion = file.Extension.ToLower();
                        if (!ELDENIA.Arena.UI.Visualization.EnumerableExtensions.Any<string>(GraphicResourceProvider.BITMAP_EXTENSIONS_SUPPORTED, s => fileExtesion == s))
                        {
                            throw new Exception(string.Format("The source file type '{0}' isn't supported graphic format.", fileExtesion));
                        }

                        // The file is added to the library straight away, outside the undo
                        // history. Only the later assignment to the connector can be undone.
                        ELDENIA.Arena3D.Design.ResourceFile resFile = ELDENIA.Arena.UI.Services.Visualization.GraphicResourceProvider.Instance.AddFileToLibrary(value);
                        newResFileID = resFile.ID;
                    }
                }
                else if (value == "<Browse library...>")
                {
                    ELDENIA.Arena.UI.Dialogs.Visualization.LibraryBrowserDialog dlg = new LibraryBrowserDialog(ResourceType.Bitmap);
                    // Cancelling the library dialog disposes it and returns without recording
                    // anything. If the selected item's data is not a LibraryResource, newResFileID
                    // stays null and the pattern is cleared.
                    if (dlg.ShowDialog() == DialogResult.OK)
                    {
                        value = dlg.SelectedItem.Name;
                        ELDENIA.Arena3D.Design.LibraryResource resource = dlg.SelectedItem.Data as ELDENIA.Arena3D.Design.LibraryResource;
                        if (resource != null)
                        {
                            ELDENIA.Arena3D.Design.ResourceFile resFile = ELDENIA.Arena.UI.Services.Visualization.GraphicResourceProvider.Instance.AddFileToLibrary(resource);
                            newResFileID = resFile.ID;
                        }
                        dlg.Dispose();
                    }
                    else
                    {
                        dlg.Dispose();
                        return;
                    }
                }
                else if (value == "<None>")
                {
                    newResFileID = null;
                }
                else
                {
                    // A name that is not found leaves newResFileID null, so the action that
                    // follows clears the pattern rather than failing.
                    ELDENIA.Arena3D.Design.ResourceFile res = ((ELDENIA.Arena3D.Design.Visualization)this.Data.Root).Library.GraphicResources.GetByName(value);
                    if (res != null)
                    {
                        newResFileID = res.ID;
                    }
                }

                // Undo restores by resource ID, not by a reference to the object, so it looks the
                // resource up again in the library at undo time.
                string oldResFileID = this.Data.LinePatternBitmap == null ? null : this.Data.LinePatternBitmap.ID;

                ActionHistoryPath path = GetRootPath();
                History.DoAction(
                    delegate(ActionState s)
                    {
                        PGWConnector route = (PGWConnector)GetContextByRootPath(path);
                        if (route != null)
                        {
                            ELDENIA.Arena3D.Design.Connector data = route.Data;
                            // Clearing the bitmap also hides the width and offset rows, keeping
                            // the grid in line with the rule set in the constructor.
                            if (newResFileID == null)
                            {
                                data.LinePatternBitmap = null;
                                PropertyDescriptors[PROPERTY_LINE_PATTERN_WIDTH].HideFlag = true;
                                PropertyDescriptors[PROPERTY_LINE_PATTERN_OFFSET].HideFlag = true;
                            }
                            else
                            {
                                // The library is reached through the scene's owner, which must be
                                // a Visualization. An ID lookup that throws is caught and treated
                                // as "not found".
                                ELDENIA.Arena3D.Design.Library library = ((ELDENIA.Arena3D.Design.Visualization)((ELDENIA.Arena3D.Design.Scene)data.Owner).Owner).Library;
                                ELDENIA.Arena3D.Design.ResourceFile resFile = null;
                                try
                                {
                                    resFile = library.GraphicResources[newResFileID];
                                }
                                catch
                                {
                                }

                                // When the ID no longer resolves, the delegate returns false
                                // without changing data or raising a change.
                                if (resFile != null)
                                {
                                    data.LinePatternBitmap = resFile;
                                    PropertyDescriptors[PROPERTY_LINE_PATTERN_WIDTH].HideFlag = false;
                                    PropertyDescriptors[PROPERTY_LINE_PATTERN_OFFSET].HideFlag = false;
                                }
                                else
                                {
                                    return false;   //Bitmap isn't in shape's library                       
                                }
                            }

                            route.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_LINE_PATTERN));
                            return true;
                        }
                        return false;
                    }, delegate(ActionState s)
                    {
                        PGWConnector route = (PGWConnector)GetContextByRootPath(path);
                        if (route != null)
                        {
                            ELDENIA.Arena3D.Design.Connector data = route.Data;
                            // The undo delegate follows the same steps as the do delegate, using
                            // the ID captured before the edit. A null ID clears the pattern and
                            // hides its rows.
                            if (oldResFileID == null)
                            {
                                data.LinePatternBitmap = null;
                                PropertyDescriptors[PROPERTY_LINE_PATTERN_WIDTH].HideFlag = true;
                                PropertyDescriptors[PROPERTY_LINE_PATTERN_OFFSET].HideFlag = true;
                            }
                            else
                            {
                                ELDENIA.Arena3D.Design.Library library = ((ELDENIA.Arena3D.Design.Visualization)((ELDENIA.Arena3D.Design.Scene)data.Owner).Owner).Library;
                                ELDENIA.Arena3D.Design.ResourceFile resFile = null;
                                try
                                {
                                    resFile = library.GraphicResources[oldResFileID];
                                }
                                catch
                                {
                                }

                                if (resFile != null)
                                {
                                    data.LinePatternBitmap = resFile;
                                    PropertyDescriptors[PROPERTY_LINE_PATTERN_WIDTH].HideFlag = false;
                                    PropertyDescriptors[PROPERTY_LINE_PATTERN_OFFSET].HideFlag = false;
                                }
                                else
                                {
                                    return false;   //Bitmap isn't in shape's library                       
                                }
                            }

                            route.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_LINE_PATTERN));
                            return true;
                        }
                        return false;
                    }
                );
            }
        }

        /// <summary>
        /// Shown in display units: the stored width multiplied by
        /// GraphicResourceProvider.DisplayUnitConversionRate.
        /// </summary>
        [Category("Line Pattern")]
        public double LinePatternWidth
        {
            get
            {
                return this.Data.LinePatternWidth * ELDENIA.Arena.UI.Services.Visualization.GraphicResourceProvider.DisplayUnitConversionRate;
            }
            set
            {
                // oldVal is the stored, unconverted value, so undo writes it straight back into the
                // stored field with no division.
                double oldVal = this.Data.LinePatternWidth;
                ActionHistoryPath path = GetRootPath();
                History.DoAction(
                    delegate(ActionState s)
                    {
                        PGWConnector route = (PGWConnector)GetContextByRootPath(path);
                        if (route != null)
                        {
                            ELDENIA.Arena3D.Design.Connector data = route.Data;
                            // Dividing turns display units back into stored units. For example,
                            // with a rate of 100, an entered 50 is stored as 0.5. When
                            // IgnoreDisplayUnitConversionRate is set, the value is stored as
                            // given.
                            data.LinePatternWidth = IgnoreDisplayUnitConversionRate ? value :
                                value / ELDENIA.Arena.UI.Services.Visualization.GraphicResourceProvider.DisplayUnitConversionRate;
                            route.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_LINE_PATTERN_WIDTH));
                            return true;
                        }
                        return false;
                    }, delegate(ActionState s)
                    {
                        PGWConnector route = (PGWConnector)GetContextByRootPath(path);
                        if (route != null)
                        {
                            ELDENIA.Arena3D.Design.Connector data = route.Data;
                            data.LinePatternWidth = oldVal;
                            route.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_LINE_PATTERN_WIDTH));
                            return true;
                        }
                        return false;
                    }
                );
            }
        }

        [Category("Line Pattern")]
        public double LinePatternOffset
        {
            get
            {
                // Same conversion as LinePatternWidth: stored units times the display rate.
                return this.Data.LinePatternOffset * ELDENIA.Arena.UI.Services.Visualization.GraphicResourceProvider.DisplayUnitConversionRate;
            }
            set
            {
                // Same unit handling as LinePatternWidth. oldVal is also in stored units here.
                double oldVal = this.Data.LinePatternOffset;
                ActionHistoryPath path = GetRootPath();
                History.DoAction(
                    delegate(ActionState s)
                    {
                        PGWConnector route = (PGWConnector)GetContextByRootPath(path);
                        if (route != null)
                        {
                            ELDENIA.Arena3D.Design.Connector data = route.Data;
                            // Divides by the rate unless IgnoreDisplayUnitConversionRate is set,
                            // the same way as the width setter.
                            data.LinePatternOffset = IgnoreDisplayUnitConversionRate ? value :
                                value / ELDENIA.Arena.UI.Services.Visualization.GraphicResourceProvider.DisplayUnitConversionRate;
                            route.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_LINE_PATTERN_OFFSET));
                            return true;
                        }
                        return false;
                    }, delegate(ActionState s)
                    {
                        PGWConnector route = (PGWConnector)GetContextByRootPath(path);
                        if (route != null)
                        {
                            ELDENIA.Arena3D.Design.Connector data = route.Data;
                            data.LinePatternOffset = oldVal;
                            route.OnPropertyChanged(new PropertyChangedArgs(PROPERTY_LINE_PATTERN_OFFSET));
                            return true;
                        }
                        return false;
                    }
                );
            }
        }

        /// <summary>
        /// The collection editor works on the connector's points through this adapter, and the grid
        /// cell shows its ToString text.
        /// </summary>
        [Category("Layout")]
        [Editor(typeof(ELDENIA.Arena.UI.Visualization.PointsCollectionEditor), typeof(UITypeEditor))]
        public ConnectorPointsList Points
        {
            get
            {
                // A new adapter is built on every read. It holds no state of its own beyond the
                // connector, so edits go straight to Data.Points.
                return new ConnectorPointsList(this.Data);
            }
        }

        public ELDENIA.Arena3D.Design.Point AddPoint()
        {
            // Passes 0 in the same argument slot that the snapshot restore fills with a saved
            // point Index.
            return this.Data.Points.Add(0);
        }

        public void PointsUpdated(string[] IDs)
        {
            // Encodes the changed point IDs into a structure-change descriptor and raises its
            // string form as the property name.
            StructurePropertyChangeDescriptor propertyDescriptor = new StructurePropertyChangeDescriptor(PROPERTY_POINTS, IDs);
            OnPropertyChanged(propertyDescriptor.ToString());
        }

        public List<string> GetStationList()
        {
            List<string> ret = new List<string>();
            // Lists the names of every station in the owning scene, in the scene's order;
            // StationListConverter uses this for the dropdown.
            foreach (ELDENIA.Arena3D.Design.Station station in ((ELDENIA.Arena3D.Design.Scene)this.Data.Owner).Stations)
            {
                ret.Add(station.Name);
            }

            return ret;
        }

        #region ISnapshotState Members

        [Browsable(false)]
        public object Snapshot
        {
            get
            {
                // Writes the points as XML: a Points root, then the route's root path, then one
                // Point per entry with its Index, Position and Rotation, each as text.
                StringBuilder sb = new StringBuilder();
                XmlTextWriter xtw = new XmlTextWriter(new System.IO.StringWriter(sb));

                xtw.WriteStartElement(ELEMENT_POINTS);
                // The root path is stored so that restoring can find the route by its index
                // instead of by a live object.
                xtw.WriteElementString(ELEMENT_PATH, this.GetRootPath().ToString());
                foreach (ELDENIA.Arena3D.Design.Point omPoint in this.Data.Points)
                {
                    xtw.WriteStartElement(ELEMENT_POINT);
                    xtw.WriteElementString(ELEMENT_INDEX, omPoint.Index.ToString());
                    xtw.WriteElementString(ELEMENT_POSITION, omPoint.Position.ToString());
                    xtw.WriteElementString(ELEMENT_ROTATION, omPoint.Rotation.ToString());
                    xtw.WriteEndElement();
                }
                xtw.WriteEndElement();

                xtw.Close();
                return sb.ToString();
            }
            set
            {
                string snapshot = value as string;
                if (!string.IsNullOrEmpty(snapshot))
                {
                    // Any exception while reading is caught and dropped. By then the points may
                    // already be cleared and partly rebuilt up to the failing element.
                    try
                    {
                        XmlTextReader xtr = new XmlTextReader(new System.IO.StringReader(snapshot));
                        // Forbids DTDs in the snapshot text.
                        xtr.DtdProcessing = DtdProcessing.Prohibit;

                        xtr.ReadStartElement(ELEMENT_POINTS);
                        string pathString = xtr.ReadElementString(ELEMENT_PATH);

                        // Nothing is changed when the stored path no longer resolves to a wrapper.
                        PGWConnector ctx = (PGWConnector)GetContextByRootPath(ActionHistoryPath.FromString(pathString));
                        if (ctx != null)
                        {
                            ELDENIA.Arena3D.Design.Connector omConnector = this.Data;
                            // Points are cleared and rebuilt from the snapshot; the points in this
                            // wrapper's Data are the ones replaced.
                            omConnector.Points.Clear();

                            // Each Point must contain Index, Position and Rotation in that order,
                            // because ReadElementString reads strictly in sequence.
                            while (xtr.IsStartElement(ELEMENT_POINT))
                            {
                                // Moves past the Point start tag so the reader sits on the Index
                                // element.
                                xtr.Read();

                                int elementID = int.Parse(xtr.ReadElementString(ELEMENT_INDEX));
                                Vector position = Vector.Empty;
                                position.FromString(xtr.ReadElementString(ELEMENT_POSITION));
                                Vector rotation = Vector.Empty;
                                rotation.FromString(xtr.ReadElementString(ELEMENT_ROTATION));

                                xtr.ReadEndElement();

                                // The saved Index is passed back to Add, and the position and
                                // rotation are then assigned to the new point.
                                ELDENIA.Arena3D.Design.Point addedPoint = omConnector.Points.Add(elementID);
                                addedPoint.Position = position;
                                addedPoint.Rotation = rotation;
                            }

                            xtr.ReadEndElement();
                            xtr.Close();

                            // Raising the Points change on the resolved wrapper lets listeners
                            // refresh the point list after the restore.
                            ctx.OnPropertyChanged(STRUCTURE_PROPERTY_POINTS);
                        }
                    }
                    catch 
                    { 
                    }
                }

            }
        }
        #endregion
    }

    /// <summary>
    /// This object is designated to provide a simpler arena.om.Connector.Points collection.
    /// List&lt;arena.om.Point&gt; gives unnecessary columns(e.g. index).
    /// System must display "Points (count=x)".
    /// </summary>
    public class ConnectorPointsList : IList<ELDENIA.Arena3D.Design.Point>
    {
        /// <summary>
        /// The only state held here; every member reads or changes the connector's live Points
        /// collection.
        /// </summary>
        ELDENIA.Arena3D.Design.Connector m_connector;

        public ConnectorPointsList(ELDENIA.Arena3D.Design.Connector connector)
        {
            m_connector = connector;
        }

        /// <summary>
        /// Gives the grid cell its "Points (count=n)" text, for example "Points (count=4)".
        /// </summary>
        public override string ToString()
        {
            return string.Format("Points (count={0})", m_connector.Points.Count);
        }

        public int IndexOf(ELDENIA.Arena3D.Design.Point item)
        {
            return m_connector.Points.IndexOf(item);
        }

        public void Insert(int index, ELDENIA.Arena3D.Design.Point item)
        {
            // Insert moves the item to the given index in the point collection instead of adding a
            // new point.
            this.m_connector.Points.Move(index, item);
        }

        public void RemoveAt(int index)
        {
            // Indexes outside 0..Count-1 are ignored without an exception.
            if (index < m_connector.Points.Count && index >= 0)
            {
                this.m_connector.Points[index].Remove();
            }
        }

        public ELDENIA.Arena3D.Design.Point this[int index]
        {
            get
            {
                return m_connector.Points[index];
            }
            set
            {
                // Replacing a point through the indexer always throws NotSupportedException.
                throw new NotSupportedException();
            }
        }

        /// <summary>
        /// Add leaves the connector's points unchanged.
        /// </summary>
        public void Add(ELDENIA.Arena3D.Design.Point item)
        {
        }

        public void Clear()
        {
            m_connector.Points.Clear();
        }

        public bool Contains(ELDENIA.Arena3D.Design.Point item)
        {
            // Membership is checked by point ID, not by reference.
            return m_connector.Points.ContainsID(item.ID);
        }

        public void CopyTo(ELDENIA.Arena3D.Design.Point[] array, int arrayIndex)
        {
            // Copies Count points starting at arrayIndex without checking bounds, so the array
            // needs Count free slots from arrayIndex.
            for (int i = 0; i < m_connector.Points.Count; i++)
            {
                array[arrayIndex + i] = m_connector.Points[i];
            }
        }

        public int Count
        {
            get { return m_connector.Points.Count; }
        }

        public bool IsReadOnly
        {
            get { return false; }
        }

        public bool Remove(ELDENIA.Arena3D.Design.Point item)
        {
            // Removes the point through the point itself and always reports success.
            item.Remove();
            return true;
        }

        public IEnumerator<ELDENIA.Arena3D.Design.Point> GetEnumerator()
        {
            // The generic enumerator wraps the raw one so that items come back typed as Point.
            return new PointsEnumerator(m_connector.Points.GetEnumerator());
        }

        System.Collections.IEnumerator System.Collections.IEnumerable.GetEnumerator()
        {
            // The non-generic enumerator returns the collection's raw enumerator without wrapping
            // it.
            return m_connector.Points.GetEnumerator();
        }
    }

    /// <summary>
    /// Need this in order to hide non-arena.om.Point item showing up in Collection editor
    /// </summary>
    public class PointsEnumerator : IEnumerator<ELDENIA.Arena3D.Design.Point>
    {
        /// <summary>
        /// Every call is passed on to this enumerator; Dispose does nothing.
        /// </summary>
        System.Collections.IEnumerator m_enumerator;

        public PointsEnumerator(System.Collections.IEnumerator enumerator)
        {
            m_enumerator = enumerator;
        }

        public ELDENIA.Arena3D.Design.Point Current
        {
            // The cast throws InvalidCastException if the underlying collection yields an item
            // that is not a Point.
            get { return (ELDENIA.Arena3D.Design.Point)m_enumerator.Current; }
        }

        public void Dispose()
        {
        }

        object System.Collections.IEnumerator.Current
        {
            // Returns the raw item without a cast, as the non-generic interface requires.
            get { return m_enumerator.Current; }
        }

        public bool MoveNext()
        {
            return m_enumerator.MoveNext();
        }

        public void Reset()
        {
            m_enumerator.Reset();
        }
    }

    public class StationListConverter : StringConverter
    {
        /// <summary>
        /// Returning true makes the grid offer a dropdown of standard values.
        /// </summary>
        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {
            return true;
        }

        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            // Requires context.Instance to be a PGWConnector. For any other instance the "as" cast
            // gives null and the GetStationList call throws.
            List<string> list = (context.Instance as PGWConnector).GetStationList();
            StandardValuesCollection collection = new StandardValuesCollection(list);
            return collection;
        }
    }
}
