/*
 * Wraps a scene station as a business class that supplies its explorer name, icons, rename and
 * delete checks, drag source and 3D node, and records its scene edits as undoable actions. When
 * `GroupIndex` is above zero the station shows as a numbered member of a station group. The add,
 * remove and move actions pass do/undo delegate pairs to the action history. The delegates find
 * their editor through a root path captured beforehand, so they do not rely on a live object
 * reference. Each add or remove publishes `DataAccess_ObjectModified` states, including an `Add`
 * state on the scene's Stations folder so that folder is refreshed.
 */
using System.Drawing;
using System.Windows.Forms;
using ELDENIA.ADK.UI;

using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Editors;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.Infrastructure;
using ELDENIA.Logging;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic;
using ELDENIA.Arena.UI.Extensions;
using ELDENIA.Arena.UI.Editors;
using ELDENIA.Arena.UI.VisualEditors;
using ELDENIA.Arena.UI.ToolWindows.Visualization;
using ELDENIA.ADK.UI.BusinessClasses.BasePages;
using ELDENIA.Arena3D.Design;
using ELDENIA.ADK.UI.States;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena.Logic
{
    /// <summary>
    /// Binds this business class to the design-side station type named in the attribute.
    /// </summary>
    [BusinessClass("ELDENIA.Arena3D.Design.Station")]
    public class BCLocation : BCSceneObjectBase, IDataSourceItem
    {
        #region Constants

        public const string DATA_CLASS = "Station";
        public const string ICON_KEY_STATION = "station";

        #endregion

        #region Fields:

        /// <summary>
        /// `Group` and `GroupIndex` are set by callers after construction; null and -1 mean the
        /// station is in no group.
        /// </summary>
        public BCStationGroup Group;
        /// <summary>
        /// Only values above zero change the displayed name, and only values below zero allow
        /// dragging, so 0 does neither.
        /// </summary>
        public int GroupIndex;

        #endregion

        #region Constructors:

        public BCLocation(Station obj)
            : this(new DataMemberInfo(obj))
        {
        }

        public BCLocation(DataMemberInfo data)
            : base(data)
        {
            // Every new wrapper starts ungrouped, even one made for an existing station, so group
            // membership must be assigned again afterwards.
            ResetGroupIndex();
        }

        public void ResetGroupIndex()
        {
            GroupIndex = -1;
            Group = null;
        }

        #endregion

        #region Properties

        /// <summary>
        /// Hides the base `Data` with a cast to `Location`; the cast throws if the wrapped data is
        /// not a `Location`.
        /// </summary>
        public new Location Data
        {
            get { return (Location)base.Data; }
        }

        public override string IconKey
        {
            get { return ICON_KEY_STATION; }
        }

        public override string PrefixIconKey
        {
            // An ungrouped station keeps the base prefix icon; a grouped one shows the locked
            // prefix only while its scene node is locked, otherwise none.
            get
            {
                if (this.Group == null)
                    return base.PrefixIconKey;

                if (SceneNodeData != null && SceneNodeData.IsLocked)
                    return PREFIX_ICON_LOCKED;

                return null;
            }
        }

        public override string PrefixIconToolTip
        {
            // Follows the same rules as `PrefixIconKey`, so the tooltip matches the icon.
            get
            {
                if (this.Group == null)
                    return base.PrefixIconToolTip;

                if (SceneNodeData != null && SceneNodeData.IsLocked)
                    return PREFIX_ICON_TOOLTIP_LOCKED;

                return null;
            }
        }

        public override string Name
        {
            // A grouped station with index 3 is shown as "[3]" alone, without its own name; an
            // index of 0 or -1 shows `Data.Name`.
            get
            {
                if (this.GroupIndex > 0)
                    return string.Format("[{0}]", this.GroupIndex);

                return Data.Name;
            }
        }
        #endregion

        #region Overrides

        public override bool Rename(RenameInfo info)
        {
            // Any exception, whether from the base rename or from building the folder, is reported
            // as an invalid or non-unique name and yields false.
            try
            {
                if (base.Rename(info))
                {
                    // On success the scene's Stations folder is given as the list to refresh. The
                    // method returns false if that folder's business class cannot be built, even
                    // though the base rename already succeeded.
                    BCExplorerBase parBC = CDataAccessServiceProvider.Instance.CreateBusinessClass(new VDCSceneFolderL2(Data.Owner as ELDENIA.Arena3D.Design.Scene, VDCSceneFolderL2Type.Stations)) as BCExplorerBase;
                    if (parBC != null)
                    {
                        info.UpdateList = new BCExplorerBase[] { parBC };
                        return true;
                    }
                }
            }
            catch
            {
                CReports.ReportInfo("Invalid or non-unique name.");
            }
            return false;
        }

        public override bool DeleteValidation()
        {
            // A station connected to a path is refused before any confirmation is shown.
            if (Data.IsUsed)
            {
                CReports.ReportInfo(
                   "The selected station can not be deleted. A station cannot be removed from the scene if it connected to a path.");
                return false;
            }

            // Index 2 of a station named "Dock" gives "Dock [2]"; an index of 0 or below gives the
            // plain name.
            string objectNameString = this.GroupIndex > 0
                        ? string.Format("{0} [{1}]", Data.Name, this.GroupIndex)
                        : string.Format("{0}", Data.Name);

            // The prompt comes from a shared resource string, with the literal text as the
            // fallback, and the name is filled into its {0}.
            string message = string.Format(
                    ResourceReader.GetResourceString("ApplicationCore.ApplicationCoreResources",
                                                          typeof(BCExplorerBase).Assembly,
                                                          "BCExplorerBase.DeleteValidation",
                                                          "ARE YOU SURE YOU WANT TO REMOVE THE NODE '{0}'?"),
                                                          objectNameString);

            return CReports.ReportInfo(message, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.Yes;
        }

        public override IMember ParentData
        {
            // A new folder value is built on each read. The owner is cast with `as`, so a
            // non-`Scene` owner gives the folder a null scene.
            get
            {
                return new VDCSceneFolderL2(Data.Owner as ELDENIA.Arena3D.Design.Scene, VDCSceneFolderL2Type.Stations);
            }
        }

        public DataItem CreateDataItem()
        {
            // The proxy takes the displayed `Name`, so a grouped station is passed as "[n]".
            VDCSimulationProxyObject obj = new VDCSimulationProxyObject(VDCSimulationObjectType.Station, Name);
            BCSimulationProxyObject proxy_obj = new BCSimulationProxyObject(obj);
            return proxy_obj.CreateDataItem();
        }

        public System.Windows.Forms.DragDropEffects GetSourceEffects()
        {
            // Only an ungrouped station can be dragged, and only while the simulation is stopped.
            if (ArenaServiceProvider.Instance.IsSimulationStopped() == true && GroupIndex < 0)
                return System.Windows.Forms.DragDropEffects.Move;
            return System.Windows.Forms.DragDropEffects.None;
        }

        #endregion

        #region Static methods

        /// <summary>
        /// Action for changing (of X and Y value) the location position or connector.
        /// ItemsCount & ArraySize ("positions", "changeTypes") > 1 for connectors set 
        /// </summary>
        public static void ActionChangePositionOfLocationAndConnectorSet(IActionHistoryContext historyContext, BCSceneObjectBase[] bcLocAndConnSet, Vector[] positions, PositionChangeType[] changeTypes)
        {
            // Captured by the do delegate. It turns false after the first resolved editor is
            // handled on the first run, so the flag argument for item 0 is false on the first run
            // and true on every redo.
            bool firstPassFlag = true;
            int itemsCount = bcLocAndConnSet.Length;
            // Nothing is recorded for an empty set or when the position count differs from the
            // object count; `changeTypes` is not compared.
            if (itemsCount <= 0 || itemsCount != positions.Length)
                return;

            Vector[] oldPositions = new Vector[itemsCount];
            ActionHistoryPath[] pathInfos = new ActionHistoryPath[itemsCount];

            // Root paths and clones of the current positions are stored before the action, so both
            // delegates can find each editor by path and undo has the old values.
            for (int i = 0; i < itemsCount; i++)
            {
                pathInfos[i] = bcLocAndConnSet[i].PGWObject.GetRootPath();
                oldPositions[i] = bcLocAndConnSet[i].SceneNodeData.Position.Clone();
            }

            historyContext.History.DoAction(delegate(ActionState s)
            {
                PGWEditorBase elEditor;
                for (int i = 0; i < itemsCount; i++)
                {
                    // If a path no longer resolves to an editor, the delegate returns false at
                    // that point, and items already moved in this pass stay moved.
                    elEditor = historyContext.GetContextByRootPath(pathInfos[i]) as PGWEditorBase;
                    if (elEditor != null)
                    {
                        switch (changeTypes[i])
                        {
                            // A scene node, whether station or connector, moves as a whole.
                            case PositionChangeType.SceneNode:
                                elEditor.SetSceneNodePosition(positions[i], (!firstPassFlag) && (i == 0));
                                break;
                            case PositionChangeType.FirstElement:
                                // First or last point changes apply only to connector editors; any
                                // other editor makes the delegate return false. A connector with a
                                // line pattern bitmap always passes true as the flag.
                                if (elEditor is PGWConnector)
                                    (elEditor as PGWConnector).SetFirstPointPosition(positions[i], (!firstPassFlag) && (i == 0) || (elEditor as PGWConnector).Data.LinePatternBitmap != null);
                                else
                                    return false;
                                break;
                            case PositionChangeType.LastElement:
                                if (elEditor is PGWConnector)
                                    (elEditor as PGWConnector).SetLastPointPosition(positions[i], (!firstPassFlag) && (i == 0) || (elEditor as PGWConnector).Data.LinePatternBitmap != null);
                                else
                                    return false;
                                break;
                        }

                        // Change types not listed in the switch do nothing but still clear the
                        // first-pass flag.
                        firstPassFlag = false;
                    }
                    else
                        return false;
                }
                return true;
            },
            delegate(ActionState s)
            {
                PGWEditorBase elEditor;
                for (int i = 0; i < itemsCount; i++)
                {
                    elEditor = historyContext.GetContextByRootPath(pathInfos[i]) as PGWEditorBase;
                    if (elEditor != null)
                    {
                        switch (changeTypes[i])
                        {
                            case PositionChangeType.SceneNode:
                                // Undo always passes true as the flag for item 0, whether or not
                                // the action has been redone.
                                elEditor.SetSceneNodePosition(oldPositions[i], i == 0);
                                break;
                            case PositionChangeType.FirstElement:
                                if (elEditor is PGWConnector)
                                    (elEditor as PGWConnector).SetFirstPointPosition(oldPositions[i], i == 0 || (elEditor as PGWConnector).Data.LinePatternBitmap != null);
                                else
                                    return false;
                                break;
                            case PositionChangeType.LastElement:
                                if (elEditor is PGWConnector)
                                    (elEditor as PGWConnector).SetLastPointPosition(oldPositions[i], i == 0 || (elEditor as PGWConnector).Data.LinePatternBitmap != null);
                                else
                                    return false;
                                break;
                        }
                    }
                    else
                        return false;
                }
                return true;
            });
        }

        public static string ActionAdd(IActionHistoryContext historyContext, BCSceneRoot bcScene, string name, bool enforceUniqueName,
                    Vector position)
        {
            Scene scene = bcScene.Data;
            string newObjectID = null;

            // The path points at the index equal to the current station count, the slot the new
            // station is expected to take, and undo resolves it through that path.
            int cnt = scene.Stations.Count;
            ActionHistoryPath path = PGWLocation.GetRootPath(cnt);

            // The unique name is worked out once, before the action, so every redo reuses the same
            // name.
            if (enforceUniqueName == true)
                name = PGWLocation.GetUniqueName(scene, name, 1);

            historyContext.History.DoAction(delegate(ActionState s)
            {
                Station obj = scene.Stations.Add();
                obj.Name = name;
                obj.Position = position.Clone();
                // The new station is registered with the scene's object manager. The `Add` state
                // is then published on its parent folder, not on the station.
                BCSceneObjectBase bc = bcScene.AddToSceneObjectManager(obj, true);


                BCBase parBC = CDataAccessServiceProvider.Instance.CreateBusinessClass(bc.ParentData);
                DataAccess_ObjectModified state = new DataAccess_ObjectModified(parBC, ModificationType.Add);
                CStateServiceProvider.Instance.SetState(state);

                // The ID is assigned inside the delegate, so the method returns null unless the
                // delegate has run by the time `DoAction` returns.
                newObjectID = obj.ID;
                return true;
            },
            delegate(ActionState s)
            {
                try
                {
                    PGWLocation cont = historyContext.GetContextByRootPath(path) as PGWLocation;
                    if (cont != null)
                    {
                        Location obj = cont.Data;
                        // A fresh wrapper is made only to carry the removed object's identity into
                        // the `Remove` notification and the manager lookup.
                        BCLocation bc = new BCLocation(obj as Station);

                        obj.Remove();
                        bc.Status = BusinessClassStatus.NotFound;
                        bcScene.RemoveFromSceneObjectManager(bc.ID);
                        DataAccess_ObjectModified state = new DataAccess_ObjectModified(bc, ModificationType.Remove);
                        CStateServiceProvider.Instance.SetState(state);

                        BCBase parBC = CDataAccessServiceProvider.Instance.CreateBusinessClass(bc.ParentData);
                        // A second `Add` state on the parent folder triggers the folder's refresh
                        // after the removal.
                        state = new DataAccess_ObjectModified(parBC, ModificationType.Add);
                        CStateServiceProvider.Instance.SetState(state);
                        return true;
                    }
                }
                catch
                {
                }
                return false;
            });

            return newObjectID;
        }

        public override bool ActionRemove()
        {
            // Only a wrapper whose status is `Ok` can be removed; otherwise nothing is recorded.
            if (Status != BusinessClassStatus.Ok)
                return false;

            Station obj = (Station)Data;

            Scene scene = (Scene)obj.Owner;
            // Name, a cloned position, colour and lock state are kept so undo can rebuild an
            // equivalent station; other properties are not kept.
            string oldName = obj.Name;
            Vector oldPosition = obj.Position.Clone();
            int oldColor = obj.Color;
            bool oldLocked = obj.IsLocked;

            ActionHistoryPath path = PGWObject.GetRootPath();

            bool result = History.DoAction(delegate(ActionState s)
            {
                try
                {
                    PGWLocation cont = GetContextByRootPath(path) as PGWLocation;
                    if (cont != null)
                    {
                        Location obj_tmp = cont.Data;

                        // The station is taken out of the scene object manager before its data is
                        // removed.
                        RemoveFromSceneObjectManager(obj_tmp);
                        BCLocation bc = new BCLocation(obj_tmp as Station);

                        obj_tmp.Remove();
                        bc.Status = BusinessClassStatus.NotFound;
                        DataAccess_ObjectModified state = new DataAccess_ObjectModified(bc, ModificationType.Remove);
                        CStateServiceProvider.Instance.SetState(state);

                        BCBase parBC = CDataAccessServiceProvider.Instance.CreateBusinessClass(bc.ParentData);
                        state = new DataAccess_ObjectModified(parBC, ModificationType.Add);
                        CStateServiceProvider.Instance.SetState(state);
                        return true;
                    }
                }
                catch
                {
                }

                return false;
            },
            delegate(ActionState s)
            {
                Station obj_tmp = scene.Stations.Add();

                // The original index is read back from the captured path. If the path index is 2
                // and the collection now holds 5 stations, the new station moves to slot 2. An
                // index of -1 or one past the end leaves it where `Add` placed it.
                int objIdx = PGWEditorBase.ParseCollectionIndexFromPath(path);
                if (objIdx > -1 && objIdx < scene.Stations.Count)
                    scene.Stations.Move(objIdx, obj_tmp);

                obj_tmp.Name = oldName;
                obj_tmp.Position = oldPosition.Clone();
                obj_tmp.Color = oldColor;
                obj_tmp.IsLocked = oldLocked;

                // The station is registered again before the folder refresh is published, so the
                // refreshed folder can include it.
                AddToSceneObjectManager(obj_tmp, true);

                BCLocation bc = new BCLocation(obj_tmp);
                BCBase parBC = CDataAccessServiceProvider.Instance.CreateBusinessClass(bc.ParentData);
                DataAccess_ObjectModified state = new DataAccess_ObjectModified(parBC, ModificationType.Add);
                CStateServiceProvider.Instance.SetState(state);
                return true;
            });

            return result;
        }

        #endregion Static methods

        #region Methods

        public override void CreateVrlNode(Batch batch, int parentID = -32768)
        {
            // The given parent ID is ignored; the base always receives -32768.
            base.CreateVrlNode(batch, -32768);

            // Mesh scale is written into the station data before the node is created from that
            // data.
            Data.Scale = GraphicResourceProvider.ApplicationMeshesScale;
            m_vrlNode = new LocationNode(batch, GetLocationName(), GetLocationType());

            (m_vrlNode as LocationNode).CreateLocation(batch, Data);

            // Lock and selection are applied after creation so the new node reflects the station's
            // current state.
            if (Data.IsLocked)
                m_vrlNode.SetLock(batch, Data.IsLocked);

            if (Selected)
                m_vrlNode.SetSelected(batch, true);
        }

        /// <summary>
        /// The node's name: the station's name, with its index in its group for a grouped station,
        /// e.g. "Dock [2]".
        /// </summary>
        private string GetLocationName()
        {
            return this.GroupIndex > 0 ? string.Format("{0} [{1}]", Data.Name, this.GroupIndex) : Data.Name;
        }

        private ApplicationGraphicResourceType GetLocationType()
        {
            // A `Station` gets the station resource; any other `Location` is drawn as an
            // intersection.
            if (Data is Station)
                return ApplicationGraphicResourceType.Station;
            else
                return ApplicationGraphicResourceType.Intersection;
        }

        #endregion Methods

        #region implement IZoomable interface

        public override double[] GetZoomNumbers()
        {
            // Returns the same fixed pair on every call.
            return new double[] { 16, 10 };
        }

        #endregion implement IZoomable interface

        public void UpdatePositionInScene(Vector pos)
        {
            // Does nothing before `CreateVrlNode` has built the node.
            if (m_vrlNode != null)
                m_vrlNode.SetPosition(pos, true);
        }

        public override void OnPropertyChanged(string propertyName)
        {
            // When there is no node, or updates are suppressed, the base handler is not called
            // either.
            if (m_vrlNode != null && IgnoreVrlUpdate == false)
            {
                switch (propertyName)
                {
                    case "Color":
                        {
                            // `Data.Color` is read as packed ARGB, for example 0xFF00FF00 is
                            // opaque green, and the rebuilt colour keeps those four components.
                            // Mesh 0 is the one recoloured.
                            Color argbColor = Color.FromArgb(Data.Color);
                            m_vrlNode.SetMeshColor(0, Color.FromArgb(argbColor.A, argbColor.R, argbColor.G, argbColor.B));
                        }
                        break;

                    default:
                        // Property names other than "Color" are passed to the base handler.
                        base.OnPropertyChanged(propertyName);
                        break;
                }
            }
        }
    }
}
