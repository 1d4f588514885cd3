/*
 * Hosts the 3D engine control as the editor window for a scene and keeps the engine, the scene's
 * business objects and the application state service in step. In edit mode it listens to engine
 * events (move, rotate, scale, select, lock, keys, immediate info) and writes each change back to
 * the business object that SceneObjectManager finds for the engine node. Data changes made
 * elsewhere arrive as state notifications and are pushed into the scene. When the package mode
 * leaves "Edit", the edit handlers are dropped, scene resources, queues, stations, storages and
 * global variables are bound by name to their runtime counterparts, and each simulation time step
 * opens a new Batch transaction. InitEditMode configures the engine only after OnShown has created
 * it and built the scene, and action history drives the window's Dirty flag.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.IO;
using System.Windows.Forms;
using System.Diagnostics;
using System.Linq;
using System.Xml;
using System.Xml.XPath;

using EngineLibrary;
using ComCtrlsNet;

using ELDENIA.Arena3D.Design;
using ELDENIA.Arena3D.Design.Extensions;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.Visualization.States;
using ELDENIA.Arena.UI.Visualization.Editors;
using ELDENIA.Arena.UI.ToolWindows.Visualization;

using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Editors;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.Application.Properties;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Layouts;
using ELDENIA.ADK.UI.Navigation;
using ELDENIA.ADK.UI.ToolWindows.PropertyGridObjects;

using ELDENIA.DataStore.Engine;

using ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic;
using ELDENIA.Arena.SimanDataProvider;

using SimEngine = ELDENIA.Arena.SimanDataProvider.SimulationEngine;
using Action = EngineLibrary.Action;
using KeyPressEventArgs = EngineLibrary.KeyPressEventArgs;
using Bitmap = ELDENIA.Arena3D.Design.Bitmap;
using Path = System.IO.Path;
using Resource = ELDENIA.Arena3D.Design.Resource;
using Queue = ELDENIA.Arena3D.Design.Queue;
using Station = ELDENIA.Arena3D.Design.Station;
using Storage = ELDENIA.Arena3D.Design.Storage;
using Entity = ELDENIA.Arena3D.Design.Entity;
using Transporter = ELDENIA.Arena3D.Design.Transporter;
using TransporterUnit = ELDENIA.Arena3D.Design.TransporterUnit;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// The main type for the SceneWindow.  Combines the current type registration and features provided and the windowing
    /// features built into the .NET Framework to add necessary logic to use as the Scene BO editor.
    /// </summary>
    /// <remarks>The Scene business class becomes the top-level window to show the Scene.
    /// Also known as the Scene Visualize window or the "Scene" window.</remarks>
    [EditorWnd("SceneWindow", "ELDENIA.Arena3D.Design.Scene", "service.ArenaServiceProvider.IsSimulationStopped", false)]
    public partial class SceneWindow : ELDENIA.ADK.UI.Editors.EditorWindow, IMessageFilter, INavigationService, ADK.UI.IActionHistoryContext
    {
        /// <summary>
        /// Identifier shared by the EditorWnd attribute, the window Text set in InitializeComponent
        /// and the navigation ID property.
        /// </summary>
        public const string EditorWindowID = "SceneWindow";

        /// <summary>
        /// Mode to fall back to when leaving Edgt; the EngineMode setter records the old mode here
        /// on every accepted change that does not leave Edgt.
        /// </summary>
        private IrrlichtMode m_lastEngineMode;
        private bool _enforceEngineModeSet = false;  //Used to enforce mode changed after Escape or FireKeyPress

        private ArenaServiceProvider m_asp;           //Arena Service Provider
        private CStateServiceProvider m_ssp;          //State Service Provider
        private CDataAccessServiceProvider m_dsp;     //Data access service provider

        private SceneObjectManager m_sceneObjectManager;
        private SceneViewManager m_sceneViewManager;

        /// <summary>
        /// Set from InitializeEngine in OnShown. While it is false, InitEditMode only wires
        /// handlers and skips all engine setup.
        /// </summary>
        private bool m_engineCreated = false;
        /// <summary>
        /// Backing value of EngineMode. The setter reads it to decide whether a change out of Edgt
        /// needs a guard.
        /// </summary>
        private IrrlichtMode m_engineMode;

        /// <summary>
        /// The status bar's "Immediate" panel, fetched once in the constructor. UpdateStatusBar
        /// overwrites its text on every immediate-info event, and ClearStatusBarImmediatePanel
        /// empties it after a move.
        /// </summary>
        private StatusBarPanel m_StatusBarIPanel;
        private System.ComponentModel.IContainer components;
        private EngineLibraryControl m_engineControl;

        #region edit mode
        /// <summary>
        /// Attaches every edit-time handler: thirteen engine events, the global menu click event
        /// and two state-service subscriptions. FinishEditMode removes the same set, so a handler
        /// added here needs its removal there; otherwise repeated switches between Edit and a run
        /// attach the delegate more than once, and it then fires several times per event.
        /// </summary>
        private void InitEditMode()
        {
            m_engineControl.FireNodeRotationChanged += new EngineLibraryControl.DFireNodeRotationChanged(engineLibraryControl_FireNodeRotationChanged);
            m_engineControl.FireNodePositionChanged += new EngineLibraryControl.DFireNodePositionChanged(engineLibraryControl_FireNodePositionChanged);
            m_engineControl.FireNodeScaleChanged += new EngineLibraryControl.DFireNodeScaleChanged(engineLibraryControl_FireNodeScaleChanged);
            m_engineControl.FireNodeSelectionChanged += new EngineLibraryControl.DFireNodeSelectionChanged(engineLibraryControl_FireNodeSelectionChanged);
            m_engineControl.FireGOChanged += new EngineLibraryControl.DFireGOChanged(engineLibraryControl_FireGOChanged);
            m_engineControl.FireTrackPointClicked += new EngineLibraryControl.DFireTrackPointClicked(engineLibraryControl_FireTrackPointClicked);
            m_engineControl.FireNodeLockChanged += new EngineLibraryControl.DFireNodeLockChanged(engineLibraryControl_FireNodeLockChanged);
            m_engineControl.FireImmediateInfo += new EngineLibraryControl.DImmediateInfo(m_engineControl_FireImmediateInfo);
            m_engineControl.FireNodeItemsChanged += new EngineLibraryControl.DNodeItemsChanged(engineLibraryControl_NodeItemsChanged);
            m_engineControl.FireModeChanged += new EngineLibraryControl.DModeChanged(engineLibraryControl_ModeChanged);
            m_engineControl.FireWalkthroughChanged += new EngineLibraryControl.DWalkthroughChanged(engineLibraryControl_WalkthroughChanged);
            m_engineControl.FireKeyPress += new EngineLibraryControl.DFireKeyPress(engineLibraryControl_FireKeyPress);
            m_engineControl.FireNodeDoubleClicked += new EngineLibraryControl.DNodeDoubleClicked(engineLibraryControl_NodeDoubleClicked);
            // Menu clicks anywhere in the application reach OnMenuItemClick for as long as edit
            // mode is active.
            MenuServiceProvider.Instance.MenuItemClicked += new Action<IMenuItem>(OnMenuItemClick);
            m_ssp.SubscribeState(new StateChangeHandler(OnObjectModifiedHandler), "DataAccess_ObjectModified");
            m_ssp.SubscribeState(new StateChangeHandler(OnToolbox_SelectedToggleItem), "Toolbox_SelectedToggleItem");

            // Restores the last display type, redraws the grid from the scene settings, resets
            // animation speed to 1 and switches every scene object back to edit visuals.
            if (m_engineCreated)
            {
                SceneViewManager.BackToLastDisplayType();
                // Grid size is kept in display units and divided by the conversion rate to give
                // engine units. For example, a size of 100 with a rate of 2 gives 50.
                m_engineControl.SetGridParameters(true, OMScene.GridMajorSpacing, OMScene.GridSize / GraphicResourceProvider.DisplayUnitConversionRate,
                                 Color.FromArgb(OMScene.GridMajorColor), Color.FromArgb(OMScene.GridColor));
                m_engineControl.SetSpeed(1);
                SwitchVRLToEditMode();
            }
        }

        /// <summary>
        /// Mirrors InitEditMode and is called when a run starts and on dispose. The active camera
        /// is saved first, while the view manager still holds the edit session's camera.
        /// </summary>
        private void FinishEditMode()
        {
            SceneViewManager.AutoSaveActiveCamera();
            m_engineControl.FireNodeRotationChanged -= new EngineLibraryControl.DFireNodeRotationChanged(engineLibraryControl_FireNodeRotationChanged);
            m_engineControl.FireNodePositionChanged -= new EngineLibraryControl.DFireNodePositionChanged(engineLibraryControl_FireNodePositionChanged);
            m_engineControl.FireNodeScaleChanged -= new EngineLibraryControl.DFireNodeScaleChanged(engineLibraryControl_FireNodeScaleChanged);
            m_engineControl.FireNodeSelectionChanged -= new EngineLibraryControl.DFireNodeSelectionChanged(engineLibraryControl_FireNodeSelectionChanged);
            m_engineControl.FireGOChanged -= new EngineLibraryControl.DFireGOChanged(engineLibraryControl_FireGOChanged);
            m_engineControl.FireTrackPointClicked -= new EngineLibraryControl.DFireTrackPointClicked(engineLibraryControl_FireTrackPointClicked);
            m_engineControl.FireTrackDoubleClick -= new EngineLibraryControl.DFireTrackDoubleClick(engineLibraryControl_FireTrackPointClicked);
            m_engineControl.FireNodeLockChanged -= new EngineLibraryControl.DFireNodeLockChanged(engineLibraryControl_FireNodeLockChanged);
            m_engineControl.FireImmediateInfo -= new EngineLibraryControl.DImmediateInfo(m_engineControl_FireImmediateInfo);
            m_engineControl.FireNodeItemsChanged -= new EngineLibraryControl.DNodeItemsChanged(engineLibraryControl_NodeItemsChanged);
            m_engineControl.FireModeChanged -= new EngineLibraryControl.DModeChanged(engineLibraryControl_ModeChanged);
            m_engineControl.FireWalkthroughChanged -= new EngineLibraryControl.DWalkthroughChanged(engineLibraryControl_WalkthroughChanged);
            m_engineControl.FireKeyPress -= new EngineLibraryControl.DFireKeyPress(engineLibraryControl_FireKeyPress);
            m_engineControl.FireNodeDoubleClicked -= new EngineLibraryControl.DNodeDoubleClicked(engineLibraryControl_NodeDoubleClicked);
            MenuServiceProvider.Instance.MenuItemClicked -= new Action<IMenuItem>(OnMenuItemClick);
            m_ssp.UnsubscribeState(new StateChangeHandler(OnObjectModifiedHandler), "DataAccess_ObjectModified");
            m_ssp.UnsubscribeState(new StateChangeHandler(OnToolbox_SelectedToggleItem), "Toolbox_SelectedToggleItem");
        }

        /// <summary>
        /// Gets the engine control of the scene.
        /// </summary>
        /// <returns>The engine control.</returns>
        public EngineLibraryControl GetEngineLibraryControl()
        {
            return m_engineControl;
        }
        #endregion

        /// <summary>
        /// Gets or sets current irrlicht engine mode.
        /// </summary>
        public IrrlichtMode EngineMode
        {
            get { return m_engineMode; }
            // Leaving Edgt is guarded. Unless BCConnector.NewConnectorInProgress is set or
            // _enforceEngineModeSet is raised, the assignment is ignored and nothing is sent to
            // the engine. Every accepted change is pushed to the engine control and published as
            // Visualization_EngineMode.
            set
            {
                bool changed=false;
                // Only the transition from Edgt to another mode is guarded. Every other change,
                // including a change into Edgt, takes the else branch.
                if (m_engineMode == IrrlichtMode.Edgt && value != IrrlichtMode.Edgt)
                {
                    if(BCConnector.NewConnectorInProgress!=null || _enforceEngineModeSet)
                    {         
                        // The pending connector reference is cleared before the mode changes and
                        // the camera returns to Maya mode.
                        BCConnector.NewConnectorInProgress = null;
                        m_engineMode = value;
                        changed = true;
                        SceneViewManager.BackToMayaMode();
                        // An empty toggle item is published so other subscribers see no toggle
                        // selected. IgnoreSender keeps this window's OnToolbox_SelectedToggleItem
                        // from receiving it and starting a cancellation again.
                        Toolbox_SelectedToggleItem state = new Toolbox_SelectedToggleItem(null);
                        state.IgnoreSender(this);
                        m_ssp.SetState(state);
                    }
                }
                else
                {
                    // The previous mode is remembered only on this path. When the guarded branch
                    // later leaves Edgt, m_lastEngineMode still holds the mode that was active
                    // before Edgt was entered.
                    m_lastEngineMode = m_engineMode;
                    m_engineMode = value;
                    changed = true;
                }
                // The engine and the state service are updated only for accepted changes. A
                // refused exit from Edgt leaves both untouched.
                if(changed)
                {
                    m_engineControl.SetMode(m_engineMode);
                    CStateServiceProvider.Instance.SetState(new Visualization_EngineMode(m_engineMode));
                }
            }
        }
        /// <summary>
        /// Occurs when menu item is clicked, if the engine is in the creating new route mode, then cancel the creation first
        /// </summary>
        /// <param name="mnuItem"></param>
        protected void OnMenuItemClick(IMenuItem mnuItem)
        {
            // A menu click while in Edgt tries to go back to the earlier mode. Without enforcement
            // the setter accepts this only when a connector is in progress.
            if(EngineMode == IrrlichtMode.Edgt)
            {
                this.EngineMode = m_lastEngineMode;
            }
        }
        /// <summary>
        /// Gets the ID of the active perspective camera.
        /// </summary>
        public string ActivePerspectiveCameraID
        {
            // Reads through SceneViewManager, so it works only after the constructor has created
            // the view manager.
            get { return SceneViewManager.ActiveCameraOM.ID; }
        }
        /// <summary>
        /// Enumerated display types.
        /// </summary>
        public SceneWindowDisplayType DisplayType
        {
            get { return SceneViewManager.DisplayType; }
            set { SceneViewManager.DisplayType = value; }
        }
        /// <summary>
        /// Check whether the walkthrough is enabled.
        /// </summary>
        /// <returns>The walkthrough is enabled.</returns>
        public bool IsWalkThroughEnabled()
        {
            // Walkthrough is offered only in single perspective view while the mode is Edg. The X
            // key handler checks this before switching.
            if (DisplayType == SceneWindowDisplayType.SinglePerspective &&
                EngineMode == IrrlichtMode.Edg)
                return true;
            return false;
        }

        #region engine library event handlers

        /// <summary>
        /// Applies the results of an engine drag. Plain objects get Position set one at a time.
        /// Locations and connectors are collected into three parallel lists and committed together
        /// by one ActionChangePositionOfLocationAndConnectorSet call. The lists are created lazily
        /// and stay null when no such object moved.
        /// </summary>
        private void engineLibraryControl_FireNodePositionChanged(object sender, List<MNodeItemInfo> NodeItems)
        {
            List<BCSceneObjectBase> LocationConnectors = null;
            List<Vector> newPositions = null;
            List<PositionChangeType> changeTypes = null;

            foreach (var item in NodeItems)
            {
                var b = GetBClass(item.NodeIndex);
				if(b==null)
					continue;
                var obj = b.PGWObject;

                try
                {
                    // Positions from the engine are already in engine units, so unit conversion is
                    // switched off for the write and restored in finally, even when the write
                    // throws.
                    obj.IgnoreDisplayUnitConversionRate = true;

                    // Locations and connectors are only queued here; their positions change when
                    // the combined action runs after the loop.
                    if (b is BCConnector || b is BCLocation)
                    {
                        if (LocationConnectors == null)
                        {
                            LocationConnectors = new List<BCSceneObjectBase>();
                            newPositions = new List<Vector>();
                            changeTypes = new List<PositionChangeType>();
                        }
                        PositionChangeType pct;
                        // A 2D item is one end of a connector line: IsStartPoint picks
                        // FirstElement, otherwise LastElement. Any other item type moved the whole
                        // node and is recorded as SceneNode.
                        if (item.ItemType == EDT_GO_TYPE.EDT_GO_TYPE_2D)
                        {
                            pct = item.IsStartPoint ? PositionChangeType.FirstElement : PositionChangeType.LastElement;
                        }
                        else
                        {
                            pct = PositionChangeType.SceneNode;
                        }
                        LocationConnectors.Add(b);
                        // Cloned so the list keeps its own vector instead of the item's instance.
                        newPositions.Add(item.ItemVector.Clone());
                        changeTypes.Add(pct);
                    }
                    else
                    {
                        // IgnoreVrlUpdate is raised around writes of values that came from the
                        // engine. The finally block lowers it for both branches.
                        b.IgnoreVrlUpdate = true;
                        obj.Position = item.ItemVector;
                    }


                }
                catch (Exception x)
                {
                    CReports.ReportError(x);
                }
                finally
                {
                    // Runs for every resolved node, including queued locations and connectors, so
                    // both flags are back to false before the next item.
                    b.IgnoreVrlUpdate = false;
                    obj.IgnoreDisplayUnitConversionRate = false;
                }

                // Additional update after changing units is required for camera
                if (b is BCCamera)
                    ((BCCamera)b).UpdateRotation();
            }


            // One combined action covers all moved locations and connectors. The lists are cleared
            // afterwards whether or not it succeeded.
            if (LocationConnectors != null)
            {
                try
                {
                    BCLocation.ActionChangePositionOfLocationAndConnectorSet(this, LocationConnectors.ToArray(), newPositions.ToArray(), changeTypes.ToArray());
                }
                catch (Exception x)
                {
                    CReports.ReportError(x);
                }
                finally
                {
                    LocationConnectors.Clear();
                    newPositions.Clear();
                    changeTypes.Clear();
                }

            }

            // The Immediate panel showed live values during the drag; it is emptied once the move
            // has been applied.
            ClearStatusBarImmediatePanel();
        }

        /// <summary>
        /// Handles edits of sub-elements of a node, where the item index picks the element. For
        /// position changes, holding-area elements and 3D connector points are moved, item 1 of a
        /// camera moves its target, and static graphics are resized. For rotation changes only
        /// holding areas react, with 90 subtracted from Z, so an engine angle of 120 is stored as
        /// 30.
        /// </summary>
        private void engineLibraryControl_FireGOChanged(object sender, List<MNodeItemInfo> NodeItems, Action action)
        {
            switch (action)
            {
                // Each item is handled in its own try, so a failure on one element is reported and
                // the rest are still applied.
                case Action.EDT_ACTION_POSITION_CHANGED:
                    foreach (var item in NodeItems)
                    {
                        var b = GetBClass(item.NodeIndex);
						if(b==null)
							continue;
                        var obj = b.PGWObject;
                        try
                        {
                            if (b is BCHoldingArea)
                            {
                                ((PGWHoldingArea)obj).ActionElementPosition(item.ItemIndex, item.ItemVector);
                            }
                            else if (b is BCConnector)	// could be Workstation
                            {
                                // Only 3D items of a connector are treated as element points; 2D
                                // items of a connector are ignored here.
                                if (item.ItemType == EDT_GO_TYPE.EDT_GO_TYPE_3D)
                                    ((PGWConnector)obj).ActionElementPosition(item.ItemIndex, item.ItemVector);
                            }
                            else if (b is BCCamera)
                            {	// could be camera's target
                                // Only item 1 of a camera is applied, as the target. Any other
                                // index or a 2D item is ignored.
                                if (item.ItemType == EDT_GO_TYPE.EDT_GO_TYPE_3D && item.ItemIndex == 1)
                                    ((PGWCamera)obj).ActionTargetElementChanged(item.ItemVector);
                            }
                            else if (b is BCStaticGraphicsObject)
                            {
                                ((PGWStaticGraphicObject)obj).ActionResize(item.ItemIndex, item.ItemType, item.ItemVector);
                            }
                        }
                        catch (Exception x)
                        {
                            CReports.ReportError(x);
                        }
                    }
                    break;
                case Action.EDT_ACTION_ROTATION_CHANGED:
                    foreach (var item in NodeItems)
                    {
                        var b = GetBClass(item.NodeIndex);
						if(b==null)
							continue;
                        // The flag is raised for every resolved node but used only by holding
                        // areas. The rotation call has its own try, so an error does not skip the
                        // reset below.
                        b.IgnoreVrlUpdate = true;
                        if (b is BCHoldingArea)
                        {
                            var obj = b.PGWObject;
                            try
                            {
                                ((PGWHoldingArea)obj).ActionElementRotation(item.ItemIndex, item.ItemVector - new Vector(0, 0, 90));
                            }
                            catch (Exception x)
                            {
                                CReports.ReportError(x);
                            }
                        }
                        b.IgnoreVrlUpdate = false;
                    }
                    break;
            }
        }

        /// <summary>
        /// Writes an engine rotation back to the object in engine units. IgnoreVrlUpdate and the
        /// unit-conversion override are raised for the write and restored in finally.
        /// </summary>
        private void engineLibraryControl_FireNodeRotationChanged(object sender, VectorPropertyEventArgs args)
        {
            BCSceneObjectBase b = GetBClass(args.NodeID);
            if (b != null)
            {
                var obj = b.PGWObject;
                try
                {
                    b.IgnoreVrlUpdate = true;
                    obj.IgnoreDisplayUnitConversionRate = true;
                    obj.Rotation = args.Vector;
                }
                catch (Exception x)
                {
                    CReports.ReportError(x);
                }
                finally
                {
                    b.IgnoreVrlUpdate = false;
                    obj.IgnoreDisplayUnitConversionRate = false;
                }

                
            }
        }
        
        /// <summary>
        /// Writes an engine scale back to the object. A static graphic whose element is a Bitmap
        /// keeps IgnoreVrlUpdate false during the write; every other object has it raised. The flag
        /// is lowered in finally in both cases.
        /// </summary>
        private void engineLibraryControl_FireNodeScaleChanged(object sender, ScalarPropertyEventArgs args)
        {
            BCSceneObjectBase b = GetBClass(args.NodeID);
			if(b==null)
				return;
            var obj = b.PGWObject;

            try
            {
                if (b is BCStaticGraphicsObject && ((BCStaticGraphicsObject)b).Data.Element is Bitmap)
                {
                    b.IgnoreVrlUpdate = false;
                }
                else
                {
                    b.IgnoreVrlUpdate = true;
                }

                obj.Scale = args.Property;

            }
            catch (Exception x)
            {
                CReports.ReportError(x);
            }
            finally
            {
                b.IgnoreVrlUpdate = false;
            }
        }

        /// <summary>
        /// Wraps a scene node in a business class, publishes DataAccess_ObjectModified for it and
        /// marks the document dirty. With ignoreSender true, this window does not receive its own
        /// notification in OnObjectModifiedHandler.
        /// </summary>
        public void SetDataAccessObjectModified(SceneNode dataObj, bool ignoreSender)
        {
            BCBase document =  m_dsp.CreateBusinessClass(dataObj);
            DataAccess_ObjectModified dsState = new DataAccess_ObjectModified(document);
            if (ignoreSender)
                dsState.IgnoreSender(this);
            m_ssp.SetState(dsState);
            m_ssp.SetState(new DataAccess_Dirty(true));
        }
        /// <summary>
        /// Mirrors engine selection onto business objects. In Edgt a click never selects: clicks on
        /// locations go to route building, and the node is unselected before returning. Outside
        /// Edgt, selecting a camera in split view with view synchronization off also makes it the
        /// active camera.
        /// </summary>
        private void engineLibraryControl_FireNodeSelectionChanged(object sender, SelectionChangeEventArgs args)
        {
            BCSceneObjectBase b = GetBClass(args.NodeID);
            if (b != null)
            {
                try
                {
                    if (args.SelectionState)
                    {
                        if (this.EngineMode == IrrlichtMode.Edgt)
                        {
                            if (b is BCLocation)
                            {
                                // When StartOrFinishRoute returns 1, the previous mode is restored
                                // with enforcement, so the guarded setter accepts it. The route at
                                // the end of OMScene.Routes is then selected.
                                if (BCConnector.StartOrFinishRoute(args.NodeID, this, SceneObjectManager, Scene.Data) == 1)
                                {
                                    _enforceEngineModeSet = true;
                                    EngineMode = this.m_lastEngineMode;
                                    _enforceEngineModeSet = false;
                                    if (OMScene.Routes.Count > 0)
                                    {
                                        string routeId = OMScene.Routes[OMScene.Routes.Count - 1].ID;
                                        BCSceneObjectBase routeObj=SceneObjectManager.GetBClass(routeId);
                                        if (routeObj != null)
                                            routeObj.Selected = true;
                                    }

                                }
                            }
                            // Runs for every click in Edgt, so a location or any other node
                            // clicked while drawing does not stay selected in the engine.
                            b.UnselectVrlNode();
                            return;
                        }
                        else if (b is BCCamera && DisplayType == SceneWindowDisplayType.Split &&
                                 ((StateBoolean)m_ssp.GetState(typeof(Visualization_ViewSynchronization))).Value == false)
                        {
                            SceneViewManager.ActiveCameraCC = (BCCamera)b;
                        }
                    }

                    // The business object takes the engine's selection state, with IgnoreVrlUpdate
                    // raised for the write and cleared in finally.
                    b.IgnoreVrlUpdate = true;
                    b.Selected = args.SelectionState;

                }
                catch (Exception x)
                {
                    CReports.ReportError(x);
                }
                finally
                {
                    b.IgnoreVrlUpdate = false;
                }
            }
        }

        /// <summary>
        /// Converts control-relative click coordinates to a scene position and passes it to
        /// BCConnector.AddTrackPoint together with this window, the object manager and the scene
        /// data.
        /// </summary>
        private void engineLibraryControl_FireTrackPointClicked(object sender, TrackPointClickedEventArgs args)
        {
            ELDENIA.Arena3D.Design.Vector p = EngineLibraryControlExtension.ConvertControlCoordinates(m_engineControl, args.x, args.y);
            BCConnector.AddTrackPoint(p, this, SceneObjectManager, Scene.Data, true);
        }
        /// <summary>
        /// Double-click dispatches by object kind. Linked-object types open through
        /// Vis3dServiceProvider. A camera becomes the active camera when views are not
        /// synchronized. A static graphic gets the literal "&lt;Browse folders...&gt;" assigned to
        /// its File property. Other kinds are ignored.
        /// </summary>
        private void engineLibraryControl_NodeDoubleClicked(object sender, NodeDoubleClickedArgs args)
        {
            BCSceneObjectBase b = GetBClass(args.NodeID);
            if (b != null)
            {
                if (b is BCEntityType || b is BCResource || b is BCTransporter || b is BCGlobalVariable)
                {
                    Vis3dServiceProvider.Instance.OpenLinkedObject(null, EventArgs.Empty);
                }
                else if (b is BCCamera && ((StateBoolean)m_ssp.GetState(typeof(Visualization_ViewSynchronization))).Value == false)
                {
                    SceneViewManager.ActiveCameraCC = (BCCamera)b;
                }
                else if (b is BCStaticGraphicsObject)
                {
                    ((PGWStaticGraphicObject)b.PGWObject).File = "<Browse folders...>";
                }
            }
        }
        /// <summary>
        /// Engine lock toggles are written to the object's Locked property. The event reuses
        /// SelectionChangeEventArgs, and SelectionState carries the new lock state.
        /// </summary>
        private void engineLibraryControl_FireNodeLockChanged(object sender, SelectionChangeEventArgs args)
        {
            BCSceneObjectBase b = GetBClass(args.NodeID);
            if (b != null)
            {
                var obj = b.PGWObject;
                try
                {
                    b.IgnoreVrlUpdate = true;
                    obj.Locked = args.SelectionState;
                }
                catch (Exception x)
                {
                    CReports.ReportError(x);
                }
                finally
                {
                    b.IgnoreVrlUpdate = false;
                }

            }
        }

        /// <summary>
        /// Mode changes that start inside the engine are only published as
        /// Visualization_EngineMode. The m_engineMode field is not touched here.
        /// </summary>
        private void engineLibraryControl_ModeChanged(object sender, IrrlichtModeEventArgs args)
        {
            CStateServiceProvider.Instance.SetState(new Visualization_EngineMode(args.Mode));
        }

        /// <summary>
        /// Keeps the view manager and the Visualization_WalkthroughMode state in line with the
        /// engine's walkthrough flag.
        /// </summary>
        private void engineLibraryControl_WalkthroughChanged(object sender, WalkthroughEventArgs args)
        {
            if (args.on)
            {
                SceneViewManager.SetWalkthroughMode();
            }
            else
            {
                SceneViewManager.BackToMayaMode();
            }
            CStateServiceProvider.Instance.SetState(new Visualization_WalkthroughMode(args.on));
        }

        /// <summary>
        /// X enters walkthrough only when it is off and IsWalkThroughEnabled allows it. Delete goes
        /// through the application's delete action. Escape leaves route drawing with enforcement.
        /// Other keys are ignored.
        /// </summary>
        private void engineLibraryControl_FireKeyPress(object sender, KeyPressEventArgs args)
        {
            switch (args.Key)
            {
                case Keys.X:
                    if (((StateBoolean)m_ssp.GetState("Visualization_WalkthroughMode")).Value == false && IsWalkThroughEnabled())
                        SceneViewManager.SetWalkthroughMode();
                    break;
                case Keys.Delete:
                    DeleteSceneNode();
                    break;
                case Keys.Escape:
                    CheckForCancellingOfRouteCreationInProgress();
                    break;
            }
        }

        /// <summary>
        /// Errors from the shared delete action are reported instead of being thrown back into the
        /// engine's key event.
        /// </summary>
        private void DeleteSceneNode()
        {
            try
            {
                ApplicationServiceProvider.Instance.OnDeleteAction(this, EventArgs.Empty);
            }
            catch (Exception x)
            {
                CReports.ReportError(x);
            }
        }

        /// <summary>
        /// Handles batched element changes. For animated objects, each 3D item's index and X
        /// component form a rescale pair. For holding areas, each 3D item's index and Z minus 90
        /// form a rotation pair, so a Z of 135 gives 45. 2D items are skipped, and no action runs
        /// when no 3D item is left.
        /// </summary>
        private void engineLibraryControl_NodeItemsChanged(object sender, NodeItemsEventArgs args)
        {
            BCSceneObjectBase b = GetBClass(args.nodeID);
			if(b==null)
				return;
            if (args.action == Action.EDT_ACTION_SIZE_CHANGED && b.Data is AnimatedObject)
            {
                List<int> arrayIndexes = new List<int>();
                List<Double> sizes = new List<Double>();
                foreach (var it in args.ItemsChangesList)
                {
                    if (it.ItemType == EDT_GO_TYPE.EDT_GO_TYPE_3D)
                    {
                        arrayIndexes.Add(it.ItemIndex);
                        sizes.Add(it.ItemVector.X);
                    }
                }
                if (arrayIndexes.Count > 0)
                    ((PGWAnimatedObject)b.PGWObject).ActionRescaleElements(arrayIndexes.ToArray(), sizes.ToArray());
            }
            else if (args.action == Action.EDT_ACTION_ROTATION_CHANGED && b.Data is ELDENIA.Arena3D.Design.HoldingArea)
            {
                List<int> arrayIndexes = new List<int>();
                List<Double> angles = new List<Double>();
                foreach (var it in args.ItemsChangesList)
                {
                    if (it.ItemType == EDT_GO_TYPE.EDT_GO_TYPE_3D)
                    {
                        arrayIndexes.Add(it.ItemIndex);
                        angles.Add(it.ItemVector.Z - 90);
                    }
                }
                if (arrayIndexes.Count > 0)
                    ((PGWHoldingArea)b.PGWObject).ActionElementsRotation(arrayIndexes.ToArray(), angles.ToArray());
            }
        }
        #endregion
        #region state events hanlers
        /// <summary>
        /// Selecting the Path toggle clears the selection, enters Edgt, stops Maya camera movement
        /// and installs this window as a message filter. A null state or null value cancels route
        /// drawing instead, and any other toggle value is ignored.
        /// </summary>
        protected void OnToolbox_SelectedToggleItem(StateBase State)
        {
            Toolbox_SelectedToggleItem wnd = State as Toolbox_SelectedToggleItem;
            if (wnd != null && wnd.Value!=null)
            {
                if (wnd.Value == "Path")
                {
                    EngineLibraryControlExtension.UnSelectAll(m_engineControl);
                    this.EngineMode = IrrlichtMode.Edgt;
                    this.SceneViewManager.DisableMayaCameraMovement();
                    // PreFilterMessage removes the filter again on the next click, key press or
                    // outside focus change.
                    Application.AddMessageFilter(this);
                }
            }
            else
            {
                this.CheckForCancellingOfRouteCreationInProgress();
            }
        }
        /// <summary>
        /// Publishes the selected object, or the scene root when nothing is selected, as the
        /// application's current object. This window is excluded as a receiver.
        /// </summary>
        private void m_sceneObjectManager_SelectedObjectChanged(BCSceneObjectBase obj)
        {
            BCBase document;
            if (obj != null)
            {
                document = (BCBase)obj;
            }
            else
            {
                document = SceneObjectManager.Scene;
            }
            Application_CurrentObject State = new Application_CurrentObject(document, this);
            State.IgnoreSender(this);
            CStateServiceProvider.Instance.SetState(State);
        }
        /// <summary>
        /// Updates the scene objects when a related data object has been modified or deleted.
        /// </summary>
        protected void OnObjectModifiedHandler(StateBase State)
        {
            // Pushes data changes made outside the engine into the scene. Only notifications whose
            // value is an explorer business class, with type Modified or Deleted, are handled, and
            // the first matching case below wins. A template refreshes all its instances, a known
            // scene object gets OnPropertyChanged, a sub-object notifies its owning scene object,
            // and the scene itself notifies the scene root.
            try
            {
                DataAccess_ObjectModified state = State as DataAccess_ObjectModified;
                if (state != null && state.Value != null)
                {
                    IMember dataobj = (IMember)state.Value.UnderlyingData;

                    // A virtual data class is replaced by its related data object before any type
                    // check.
                    if (dataobj is ADK.UI.VirtualDataClasses.VirtualDataClass)
                        dataobj = ((ADK.UI.VirtualDataClasses.VirtualDataClass)dataobj).RelatedDataObject as IMember;

                    if (state.Value is BCExplorerBase)
                    {
                        // If a modification has been made to a Scene Object from the NET tool panel
                        if (state.Type == ModificationType.Modified ||
                            state.Type == ModificationType.Deleted )
                        {
                            // Template changes go to every instance, even when the template itself
                            // is not a scene object.
                            if (dataobj is SceneNodeTemplate)
                            {
                                UpdateAllTemplateInstances((SceneNodeTemplate)dataobj);
                            }
                            // Look to ensure that the SceneObject has a counterpart synchronized in the 3D engine...
                            else if (dataobj != null && SceneObjectManager.Contains(dataobj.ID))
                            {
                                BCSceneObjectBase b = GetBClass(dataobj.ID);
                                string propertyName = state.ChangedProperty;
                                // A StyleClassStructure change on an animated object is applied as
                                // a refresh of all instances of its template, not as a property
                                // change of this one object.
                                if (propertyName == "StyleClassStructure")
                                {
                                    if (b.Data is AnimatedObject)
                                    {
                                        // After modification were done from Nested Editor, need to update all Template's Instances!
                                        UpdateAllTemplateInstances(((AnimatedObject)b.Data).Template);
                                    }
                                }
                                else
                                    b.OnPropertyChanged(propertyName);
                            }
                            // No matching SceneObject, but may be the SceneObject's handler (Graphcis, Frame, etc.)
                            else if (dataobj is SceneNode)
                            {
                                // The node is looked up by ID in the visualization root. Its owner
                                // is notified with the node's runtime type name as the property
                                // name.
                                object om = ((Arena3D.Design.Visualization)Scene.Data.Root).GetObjectByID(dataobj.ID);
                                if (SceneObjectManager.Contains(((DSBase)om).OwnerID))
                                {

                                    BCSceneObjectBase b = GetBClass(((DSBase)om).OwnerID);
                                    b.OnPropertyChanged(om.GetType().Name);

                                }
                            }
                            //If a modification has been made to the scene property from the NET tool panel
                            else if (dataobj is Scene)
                            {
                                // Scene-level property changes go to the scene root business
                                // object, not to the edited instance.
                                BCScene.OnPropertyChanged(state.ChangedProperty);
                            }
                        }
                    }
                }
            }
            catch (Exception x)
            {
                CReports.ReportError(x);
            }
        }

        /// <summary>
        /// Sends a StyleClass change to every instance in IsUsedBy that exists in this scene. An
        /// error on one instance is reported and the loop goes on to the next.
        /// </summary>
        private void UpdateAllTemplateInstances(SceneNodeTemplate template)
        {
            if (template != null && template.IsUsed)
            {
                foreach (var id in template.IsUsedBy)
                {
                    try
                    {
                        if (this.SceneObjectManager.Contains(id))
                        {
                            BCSceneObjectBase b = GetBClass(id);
                            b.OnPropertyChanged("StyleClass");
                        }
                    }
                    catch (Exception e)
                    {
                        CReports.ReportError(e);
                    }
                }
            }

        }
        #endregion
        #region IMessageFilter implementation
        /// <summary>
        /// Standard Win32 message codes that PreFilterMessage compares against.
        /// </summary>
        private const int WM_SETFOCUS = 0x0007;
        private const int WM_KEYDOWN = 0x0100;
        private const int WM_LBUTTONDOWN = 0x0201;
        private const int WM_RBUTTONDOWN = 0x0204;

        /// <summary>
        /// Active only while drawing a route. A mouse button or key press in the engine control
        /// just removes the filter. Focus, a mouse button or a key press anywhere else first
        /// cancels route drawing with enforcement. Returning false lets every message go on to its
        /// target, and exceptions are swallowed so they are not raised from the message loop.
        /// </summary>
        public bool PreFilterMessage(ref Message m)
        {
            try
            {
                if (m.HWnd == m_engineControl.Handle)
                {
                    if (m.Msg == WM_LBUTTONDOWN ||
                        m.Msg == WM_RBUTTONDOWN ||
                        m.Msg == WM_KEYDOWN)
                        Application.RemoveMessageFilter(this);
                }
                else
                {
                    //if focus, mouse button down or key down events were invoked not from irr engine control
                    if (m.Msg == WM_SETFOCUS ||
                        m.Msg == WM_LBUTTONDOWN ||
                        m.Msg == WM_RBUTTONDOWN ||
                        m.Msg == WM_KEYDOWN)
                    {
                        CheckForCancellingOfRouteCreationInProgress();
                        Application.RemoveMessageFilter(this);
                    }
                }
            }
            catch { }
            return false;
        }
        #endregion

        
        /// <summary>
        /// Builds the window in a fixed order: service singletons, then InitializeComponent, which
        /// creates m_engineControl, then the batch and the managers that take the control. The view
        /// manager needs the object manager, so it is created second. The mode and simulation-mode
        /// subscriptions made here are removed in EditorDispose.
        /// </summary>
        public SceneWindow(EditorWindowsServiceProvider ewsp, BCScene instance)
            : base(ewsp, instance)
        {
            this.m_asp = ArenaServiceProvider.Instance;
            this.m_ssp = CStateServiceProvider.Instance;
            this.m_dsp = CDataAccessServiceProvider.Instance;
            
            InitializeComponent();

            // The shared Batch is bound to this engine control before any scene object is created.
            Batch.InitBatch(m_engineControl);
            
            m_sceneObjectManager = new SceneObjectManager(m_engineControl, Scene.Data);
            m_sceneObjectManager.SelectedObjectChanged += new Action<BCSceneObjectBase>(m_sceneObjectManager_SelectedObjectChanged);

            m_sceneViewManager = new SceneViewManager(m_engineControl, Scene.Data, m_sceneObjectManager);

            m_StatusBarIPanel = StatusBarServiceProvider.Instance.StatusBarPanels["Immediate"];

            // Package mode changes drive the switch between edit and simulation handlers in
            // ModeChangeHandler.
            m_ssp.SubscribeState(new StateChangeHandler(ModeChangeHandler), typeof(Application_PackageMode), true);

            m_ssp.SubscribeState(new StateChangeHandler(SimulationModeChangeHandler), typeof(ELDENIA.Arena.UI.Visualization.States.Visualization_SimulationMode));

            // History updates drive the window's Dirty flag through m_history_Updated.
            m_history = new ADK.UI.ActionHistory();
            m_history.Updated += new Action<ADK.UI.ActionHistory, ADK.UI.ActionHistoryUpdateType>(m_history_Updated);

            //Create all objects in scene, but don't display them
            this.SceneObjectManager.PreBuildEditorScene();
        }
        /// <summary>
        /// The edited instance as handed to the base editor; OMScene is its Data.
        /// </summary>
        protected BCScene Scene
        {
            get { return (BCScene) m_instance; }
        }
        /// <summary>
        /// Scene root as held by the object manager, separate from the Scene property.
        /// </summary>
        public BCSceneRoot BCScene
        {
            get { return SceneObjectManager.Scene; }
        }
        public Scene OMScene
        {
            get { return Scene.Data; }
        }
        /// <summary>
        /// The package's "Edit" mode attaches the editing handlers; a run (any other mode) the animation.
        /// </summary>
        protected override void ModeChangeHandler(StateBase state)
        {
            // Starting a run finishes edit mode before simulation mode is set up, and returning to
            // Edit tears down simulation first, so after a switch only one handler set is
            // attached.
            if (state.ToString() == "Edit")
            {
                FinishSimulationMode();
                InitEditMode();
            }
            else
            {
                FinishEditMode();
                InitSimulationMode();
            }
        }
        /// <summary>
        /// PreRun freezes animation with speed 0. Running resets transfer tracking and applies the
        /// requested speed. Stopped changes nothing.
        /// </summary>
        private void SimulationModeChangeHandler(StateBase state)
        {
            Visualization_SimulationMode mode = (Visualization_SimulationMode)state;
            switch (mode.RunMode)
            {
                case RunMode.PreRun:
                    m_engineControl.SetSpeed(0);
                    break;
                case RunMode.Running:
                    EntityTransferInfo.Reset();
                    SetAnimationSpeed();
                    break;
                case RunMode.Stopped:
                    break;
            }
        }
        /// <summary>
        /// Returns relative scene object by OM id.
        /// </summary>
        /// <param name="omID">OM id of scene object.</param>
        /// <returns>BC scene object.</returns>
        public BCSceneObjectBase GetBClass(string omID)
        {
            // Both overloads delegate to the object manager. Callers in this window check for a
            // null result before use, except where the ID was first checked with Contains.
            return this.SceneObjectManager.GetBClass(omID);
        }
        /// <summary>
        /// Returns relative scene object by VRL id.
        /// </summary>
        /// <param name="vrlId">VRL id of scene object.</param>
        /// <returns>BC scene object.</returns>
        public BCSceneObjectBase GetBClass(int vrlId)
        {
            return this.SceneObjectManager.GetBClass(vrlId);
        }
        /// <summary>
        /// Editor dispose.
        /// </summary>
        /// <param name="disposing">Flag of disposing.</param>
        protected void EditorDispose(bool disposing)
        {
            // Unhooks history, common, edit and simulation handlers, the state subscriptions, the
            // object manager and the control's drag and focus events. Because m_engineControl is
            // set to null at the end, a second call does nothing.
            if (disposing && m_engineControl != null)
            {
                if (m_history != null)
                {
                    m_history.Updated -= new Action<ADK.UI.ActionHistory, ADK.UI.ActionHistoryUpdateType>(m_history_Updated);
                    m_history = null;
                }
                // FinishSimulationMode does its work only when an engine exists, so calling both
                // finish methods is valid in either mode.
                FinishCommon();
                FinishEditMode();
                FinishSimulationMode();
                m_ssp.UnsubscribeState(new StateChangeHandler(this.SimulationModeChangeHandler), typeof(ELDENIA.Arena.UI.Visualization.States.Visualization_SimulationMode));
                m_ssp.UnsubscribeState(new StateChangeHandler(this.ModeChangeHandler), typeof(Application_PackageMode));

                if (m_sceneObjectManager != null)
                {
                    m_sceneObjectManager.SelectedObjectChanged -= new Action<BCSceneObjectBase>(m_sceneObjectManager_SelectedObjectChanged);
                    m_sceneObjectManager.Dispose();
                }

                if (m_engineControl != null)
                {
                    m_engineControl.DragOver -= new DragEventHandler(SceneWindow_DragOver);
                    m_engineControl.LostFocus -= new System.EventHandler(this.SceneWindow_LostFocus);
                    m_engineControl.DragDrop -= new DragEventHandler(SceneWindow_DragDrop);
                    m_engineControl = null;
                }
            }
        }

        #region INavigationService Members

        /// <summary>
        /// Navigation service identity reuses the editor window ID.
        /// </summary>
        public string ID
        {
            get { return SceneWindow.EditorWindowID; }
        }

        public INavigationService ParentService
        {
            get { return m_serviceprovider; }
        }

        public NavigationServicePriority Priority
        {
            get { return NavigationServicePriority.High; }
        }
        public SceneObjectManager SceneObjectManager
        {
            get { return m_sceneObjectManager; }
        }
        public SceneViewManager SceneViewManager
        {
            get { return m_sceneViewManager; }
        }

        /// <summary>
        /// Selects the object whose ID is in the navigation path and brings it into view. In split
        /// or single ortho view, the ortho camera is centred on the object at the camera's own
        /// height with the object's width. In single perspective view, the engine frames the node.
        /// It returns true in every case, and errors are reported only as information.
        /// </summary>
        public bool NavigateObject(NavigationInfo navigationInfo)
        {
            try
            {
                if (this.SceneObjectManager.Contains(navigationInfo.NavigationPath.DataObjectID))
                {
                    BCSceneObjectBase o=GetBClass(navigationInfo.NavigationPath.DataObjectID);
                    o.Selected = true;
                    if (SceneViewManager.DisplayType == SceneWindowDisplayType.Split ||
                        SceneViewManager.DisplayType == SceneWindowDisplayType.SingleOrtho)
                    {
                        BCSceneRoot r = SceneObjectManager.Scene;
                        
                        Vector backSize = r.GetPositionAndSize()[1];
                        
                        Vector[] posAndSize = o.GetPositionAndWidth();
                        
                        Vector position = posAndSize[0].Clone();
                        // The camera keeps its own Z, so only the horizontal position changes.
                        position.Z = SceneViewManager.OrthoCameraOM.Position.Z;
                        double width = posAndSize[1].X;

                        SceneViewManager.OrthoCamera.SetPositionAndWidth(0,
                            position,
                            width);
                    }
                    else if (SceneViewManager.DisplayType == SceneWindowDisplayType.SinglePerspective)
                    {
                        // The second zoom number of the object is passed to the engine for
                        // framing.
                        m_engineControl.FindInScenePerspective(o.GetEngID(), o.GetZoomNumbers()[1]);
                    }
                }
            }
            catch
            {
                CReports.ReportInfo(String.Format("Not implement yet: {0}, {1}", navigationInfo.NavigationPath, navigationInfo.ToString()));
            }
            return true;
        }

        /// <summary>
        /// This window cannot create navigation info; any call throws.
        /// </summary>
        public NavigationInfo CreateNavigationInfo(object targetObject)
        {
            throw new NotSupportedException();
        }

        #endregion

        #region EditorWindow Members

        /// <summary>
        /// Removes the immediate-info handler. FinishEditMode removes it too, and removing a
        /// delegate that is not attached has no effect.
        /// </summary>
        private void FinishCommon()
        {
            m_engineControl.FireImmediateInfo -= new EngineLibrary.EngineLibraryControl.DImmediateInfo(m_engineControl_FireImmediateInfo);
        }

        /// <summary>
        /// Camera state is saved with the document data, while window layout is saved as the base
        /// layouts followed by SceneWindowLayout.
        /// </summary>
        protected override IEnumerable<ControlLayout> ProvidePersistentDataState()
        {
            yield return new SceneCameraLayout(this);
        }
        protected override IEnumerable<ControlLayout> ProvidePersistentLayout()
        {
            foreach (var cl in base.ProvidePersistentLayout())
            {
                yield return cl;
            }
            yield return new SceneWindowLayout(this);
        }
        #endregion

        #region event handlers
        /// <summary>
        /// Setting null clears the panel text.
        /// </summary>
        private void ClearStatusBarImmediatePanel()
        {
            m_StatusBarIPanel.Text = null;
        }

        /// <summary>
        /// Occurs when drag event has been finished by the mouse up. Create new scene object, which dirived from data object, that dragged.
        /// </summary>
        /// <param name="drgevent"></param>
        private void SceneWindow_DragDrop(object sender, DragEventArgs drgevent)
        {
            // Creates scene objects from three drop sources. Data items in the DtoHelper format
            // are simulation proxies and static graphics given as XML, or resource files that go
            // through a dialog. Toolbox items are matched by type name. The third source is a
            // custom string format also accepted by SceneWindow_DragOver. The new object's ID is
            // collected in newObjectID so it can be selected afterwards. Errors are reported, and
            // base.OnDragDrop runs in every case.
            string newObjectID = null;
            try
            {
                // Drop coordinates are desktop coordinates; the engine converts them to the scene
                // position that every branch uses.
                Vector posVect = m_engineControl.ConvertDesktopCoordinates(drgevent.X, drgevent.Y);
                if (drgevent.Data.GetDataPresent(DtoHelper.FormatName))
                {
                    ADK.UI.DataItem[] dis = DtoHelper.DataItemsFromDataObject(drgevent.Data);
                    if (dis != null && dis.Length > 0)
                    {
                        // Only the first data item is used, even when several are dropped.
                        if (String.Compare(dis[0].FullClassName, typeof(VDCSimulationProxyObject).FullName) == 0 ||
                            String.Compare(dis[0].FullClassName, typeof(StaticGraphicsObject).FullName)==0)
                        {
                            newObjectID = CreateVisualizationObjectFromXml(dis[0].Data.ToString(), posVect);
                        }
                        else if (String.Compare(dis[0].FullClassName, typeof(ResourceFile).FullName) == 0)
                        {
                            // The resource file is looked up in the open document by the item's
                            // DataID.
                            ResourceFile resFile = m_dsp.DocumentPort.DocumentRoot.GetObjectByID(dis[0].DataID) as ResourceFile;
                            if(resFile != null)
                            {
                                ADK.UI.ProgressCallback ev = null;

                                // The dialog gets the scene's base unit. Only OK creates the
                                // object, inside a progress label with a wait cursor that is
                                // restored in finally.
                                var dlg = new Dialogs.InsertStaticObjectDialog(resFile, OMScene.BaseUnit);
                                if (dlg.ShowDialog() == DialogResult.OK)
                                {
                                    if (ev == null)
                                        ev = delegate(ADK.UI.CProgress p)
                                        {
                                            try
                                            {
                                                p.Cursor = Cursors.WaitCursor;
                                                p.Label = "Assigning image...";

                                                newObjectID = BCStaticGraphicsObject.ActionAdd(this, BCScene, Path.GetFileNameWithoutExtension(resFile.Name),
                                                    resFile.Type, posVect, Vector.Empty, dlg.Scale, resFile.ID);
                                            }
                                            finally
                                            {
                                                p.Cursor = Cursors.Default;
                                            }
                                        };

                                    // create new BC object and its counterpart object in the engine
                                    ADK.UI.CProgress.ShowLabel(ev);
                                }
                            }
                            else
                            {
                                // An unresolved resource file ID ends in the outer catch and is
                                // reported.
                                throw new NullReferenceException();
                            }
                        }
                    }
                }
                else if (drgevent.Data.GetDataPresent(typeof(ADK.UI.ToolboxType)))
                {
                    ADK.UI.ToolboxType tbType = drgevent.Data.GetData(typeof(ADK.UI.ToolboxType)) as ADK.UI.ToolboxType;
                    // Each toolbox type maps to an ActionAdd with a fixed default name at the drop
                    // position. An unknown type leaves newObjectID null, so nothing is selected.
                    switch (tbType.Type)
                    {   
                        case "2dImage":
                            newObjectID = BCStaticGraphicsObject.ActionAdd(this, BCScene, "2D Image", ResourceType.Bitmap,
                                posVect, Vector.Empty, 1, null);
                            break;
                        case "3dImage":
                            newObjectID = BCStaticGraphicsObject.ActionAdd(this, BCScene, "3D Image", ResourceType.Mesh,
                                posVect, Vector.Empty, 1, null);
                            break;
                        case "Station":
                            newObjectID = BCLocation.ActionAdd(this, BCScene, "Station",
                                true, posVect);
                            break;
                        case "GlobalVariable":
                            newObjectID = BCGlobalVariable.ActionAdd(this, BCScene, "Global Variable",
                                posVect, Vector.Empty, 1);
                            break;	
						case "Entity":
                            newObjectID = BCEntityType.ActionAdd(this, BCScene, "Entity",
                                true, posVect, Vector.Empty, 1);
                            break;
                        case "Resource":
                            newObjectID = BCResource.ActionAdd(this, BCScene, "Resource",
                                true, posVect, Vector.Empty, 1);
                            break;
                        case "Queue":
                            newObjectID = BCQueue.ActionAdd(this, BCScene, "Queue",
                                true, posVect, Vector.Empty, 1);
                            break;
                        case "Storage":
                            newObjectID = BCStorage.ActionAdd(this, BCScene, "Storage",
                                true, posVect, Vector.Empty, 1);
                            break;
                        default:
                            break;
                    }
                }
                else if(drgevent.Data.GetDataPresent("Coliseum:ThumbInfo:1.0"))
                {
                    string thumbInfo = drgevent.Data.GetData("Coliseum:ThumbInfo:1.0") as string;


                    // Same dialog and progress flow as for resource files, but the name, type and
                    // ID come from the resource file the dialog resolves.
                    var dlg = new Dialogs.InsertStaticObjectDialog(thumbInfo, OMScene.BaseUnit);
                    if (dlg.ShowDialog() == DialogResult.OK)
                    {
                        // create new BC object and its counterpart object in the engine
                        ADK.UI.CProgress.ShowLabel(delegate(ADK.UI.CProgress p)
                        {
                            try
                            {
                                p.Cursor = Cursors.WaitCursor;
                                p.Label = "Assigning image...";

                                newObjectID = BCStaticGraphicsObject.ActionAdd(this, BCScene, Path.GetFileNameWithoutExtension(dlg.ResourceFile.Name),
                                    dlg.ResourceFile.Type, posVect, Vector.Empty, dlg.Scale, dlg.ResourceFile.ID);
                            }
                            finally
                            {
                                p.Cursor = Cursors.Default;
                            }
                        });
                    }
                }

                // The new object is selected and the engine control focused, so key actions such
                // as Delete apply to it at once.
                if (newObjectID != null)
                {
                    BCSceneObjectBase newObj = SceneObjectManager.GetBClass(newObjectID);
                    if (newObj != null)
                    {
                        newObj.Selected = true;
                        m_engineControl.Focus();
                    }
                }
            }
            catch (Exception x)
            {
                CReports.ReportError(x);
            }

            // Called outside the try, so base drop handling runs even after a reported error.
            base.OnDragDrop(drgevent);
        }

        private void SceneWindow_DragEnter(object sender, DragEventArgs e)
        {
        }

        private void SceneWindow_DragLeave(object sender, EventArgs e)
        {
        }
        /// <summary>
        /// Losing focus cancels route drawing without enforcement, so the mode leaves Edgt only
        /// when a connector is in progress.
        /// </summary>
        private void SceneWindow_LostFocus(object sender, EventArgs e)
        {
            CheckForCancellingOfRouteCreationInProgress(false);
        }
        /// <summary>
        /// Occurs when dragged to SceneWindow object, allow move and copy effects.
        /// </summary>
        /// <param name="drgevent"></param>
        private void SceneWindow_DragOver(object sender, DragEventArgs drgevent)
        {
            // Drop effects are set only while the simulation is stopped and neither Edgtr.Inst.Red
            // nor Edgtr.Inst.Bed is set; otherwise the effect is left as it was.
            if (m_asp.IsSimulationStopped() && !Edgtr.Inst.Red && !Edgtr.Inst.Bed)
            {
                //If the cursor located in the area of Irr engine control
                if (m_engineControl.RectangleToScreen(m_engineControl.ActiveRectangle).Contains(drgevent.X, drgevent.Y))
                {
                    // Inside the engine's active rectangle, accepted formats get Move or Copy.
                    // Outside it, the effect is None.
                    if (drgevent.Data.GetDataPresent(DtoHelper.FormatName))
                    {
                        ADK.UI.DataItem[] dis = DtoHelper.DataItemsFromDataObject(drgevent.Data);
                        if (dis != null && dis.Length > 0)
                        {
                            // Data items are accepted only when their InstanceID equals this
                            // process ID as a string, so items from another running instance are
                            // refused.
                            if (Process.GetCurrentProcess().Id.ToString() == dis[0].InstanceID)
                            {
                                if (String.Compare(dis[0].FullClassName, typeof(VDCSimulationProxyObject).FullName) == 0)
                                {
                                    drgevent.Effect = DragDropEffects.Move;
                                }
                                else if (String.Compare(dis[0].FullClassName, typeof(ResourceFile).FullName) == 0)
                                {
                                    drgevent.Effect = DragDropEffects.Copy;
                                }
                                else if (String.Compare(dis[0].FullClassName, typeof(StaticGraphicsObject).FullName)==0)
                                {
                                    drgevent.Effect = DragDropEffects.Copy;
                                }
                            }
                        }
                    }
                    else if (drgevent.Data.GetDataPresent(typeof(ADK.UI.ToolboxType)))
                    {
                        drgevent.Effect = DragDropEffects.Copy;
                    }
                    else if (drgevent.Data.GetDataPresent("Coliseum:ThumbInfo:1.0"))
                    {
                        drgevent.Effect = DragDropEffects.Copy;
                    }
                }
                else
                {
                    drgevent.Effect = DragDropEffects.None;
                }
            }
            // Base drag handling runs whatever effect was chosen.
            base.OnDragOver(drgevent);
        }
        #endregion

        /// <summary>
        /// Occurs when the engine reports immediate info (moving, rotating, scaling, splitter, mouse position).
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param>
        private void m_engineControl_FireImmediateInfo(object sender, ImmediateInfoEventArgs args)
        {
            #region Update Status bar
            UpdateStatusBar(args.Info);
            #endregion

            // The splitter value is stored only when the drag ends, truncated to whole percent:
            // 0.426 becomes 42, while the status bar rounds the same value to 43.
            if (args.Info is CImmediateSplitterPercentage)
            {
                // When the splitter has stopped moving, store its percentage.
                CImmediateSplitterPercentage info = (CImmediateSplitterPercentage)args.Info;
                if (!info.IsChanging)
                {
                    SceneViewManager.SplitterPercentage = (int)(info.SplitterPercentage * 100);
                }
            }
        }
        /// <summary>
        /// Updates the status bar pane with the immediate mode info from the VRL.
        /// </summary>
        /// <param name="lcInfo">
        /// The class <see cref="CImmediateInfo" />, containing information on the immediate mode (from the VRL)
        /// Note that several sub-classes of the immediate info (class CImmediateInfo) exist, make sure to look at the 'GetType'
        /// or use 'is' keyword to determine whether you've got the right one.</param>
        private void UpdateStatusBar(CImmediateInfo lcInfo)
        {
            // Formats one kind of immediate info into the Immediate panel text. The panel is set
            // on every call, so any case that leaves infoStr null clears it, for example when a
            // move stops changing.
            string infoStr = null;
            if (lcInfo is CImmediateMoveInfo)
            {
                CImmediateMoveInfo info = (CImmediateMoveInfo)lcInfo;
                // A frozen move writes a warning to the application panel while the drag lasts and
                // resets that panel when it ends. The Immediate panel gets null in both cases.
                if (info.frozen)
                {
                    if (info.IsChanging)
                    {
                        StatusBarServiceProvider.Instance.ApplicationPanel.Text =
                            "Object move capability restricted due to camera angle.  Change current view to enable editing via helper object.";
                    }
                    else
                    {
                        StatusBarServiceProvider.Instance.ResetApplication();
                    }
                }
                else if (info.IsChanging && info.@params.Count > 0)
                {
                    // Only the first moved node's position is shown. A node owned by a resource is
                    // positioned relative to it, so the resource position is added before scaling
                    // by the display rate. For example, a relative (1,2) under a resource at
                    // (10,10) with rate 2 shows as (22,24).
                    double rate = GraphicResourceProvider.DisplayUnitConversionRate;
                    BCSceneObjectBase bcObj = GetBClass(info.@params[0].nodeID);
                    if (bcObj.Data.Owner is Resource)
                    {
                        // nested members of resource
                        Resource res = (Resource)bcObj.Data.Owner;
                        info.@params[0].position += res.Position;
                    }
                    info.@params[0].position *= rate;


                    // Only X and Y are formatted for display.
                    infoStr = info.@params[0].position.GetFormattedString(VectorFormatType.XY);
                }
            }
            else if (lcInfo is CImmediateSplitterPercentage)
            {
                CImmediateSplitterPercentage info = (CImmediateSplitterPercentage)lcInfo;
                if (info.IsChanging)
                {
                    // A splitter fraction of 0.426 shows as "43 : 57".
                    int spVal = (int)Math.Round(info.SplitterPercentage * 100);
                    infoStr = String.Format("{0} : {1}", spVal, 100 - spVal);
                }
            }
            else if (lcInfo is CImmediateRotationAngle)
            {
                CImmediateRotationAngle info = (CImmediateRotationAngle)lcInfo;
                if (info.IsChanging)
                {
                    // An angle of 45.678 shows as "45.68 deg." and 90 as "90 deg.", since the
                    // format drops trailing zero decimals.
                    infoStr = Math.Round(info.Angle, 2, MidpointRounding.AwayFromZero).ToString("##0.##") + " deg.";
                }
            }
            else if (lcInfo is CImmediateScale)
            {
                CImmediateScale info = (CImmediateScale)lcInfo;
                if (info.IsChanging)
                {
                    // A scale factor of 1.25 shows as "125%".
                    int scale = (int)Math.Round(info.Scale * 100);
                    infoStr = scale.ToString() + "%";
                }
            }
            else if (lcInfo is CImmediateMousePos)
            {
                CImmediateMousePos info = (CImmediateMousePos)lcInfo;
                if (info.IsChanging)
                {
                    // The mouse position is scaled by the display rate and shown with two
                    // decimals, with Z fixed at 0: (1.234, 5.678) with rate 2 gives
                    // "[2.47,11.36,0]".
                    Vector v = info.Pos * GraphicResourceProvider.DisplayUnitConversionRate;
                    infoStr = String.Format("[{0:F2},{1:F2},0]", v.X, v.Y);
                }
            }

            m_StatusBarIPanel.Text = infoStr;
        }

        /// <summary>
        /// Invoke window as top-level user control.
        /// </summary>
        public override void ShowEditorWindow()
        {
            // Print splash for a time, while OnShown event is invoked (engine is created and data is initialized)
            ADK.UI.CProgress.ShowLabel(delegate(ADK.UI.CProgress p)
            {
                // The base call runs inside the progress label delegate, so the label is shown for
                // the whole of that call.
                p.Label = "Initializing graphics engine...";
                base.ShowEditorWindow();
            });
        }

        /// <summary>
        /// If a route creation is in progress, cancel it and return to the previous mode.
        /// </summary>
        private void CheckForCancellingOfRouteCreationInProgress(bool enforceModeSet=true)
        {
            // Leaves Edgt for m_lastEngineMode. With enforceModeSet true the setter accepts the
            // change in any case; with false it does so only when a connector is in progress. The
            // flag is reset right after the assignment.
            if (this.EngineMode == IrrlichtMode.Edgt)
            {
                if (enforceModeSet)
                    _enforceEngineModeSet = true;
                EngineMode = m_lastEngineMode;
                if(enforceModeSet)
                    _enforceEngineModeSet=false;
            }
        }
        /// <summary>
        /// Occurs when window is created froze environment until create the engine scene.
        /// </summary>
        /// <param name="e"></param>
        protected override void OnShown(System.EventArgs e)
        {
            // Create the 3D Engine.
            m_engineCreated = m_engineControl.InitializeEngine(Color.FromArgb(Scene.Data.BackColor));

            // If the engine cannot be created, showing the window stops with
            // EngineNotCreatedException and nothing below runs.
            if (!m_engineCreated)
            {
                throw new EngineNotCreatedException();
            }

            // Frame rate and info overlay come from the scene data before any object is built.
            m_engineControl.SetMaxFrameRate(Scene.Data.FrameRate);
            m_engineControl.SetInfoVisible(Scene.Data.SceneInfo);
            GraphicResourceProvider.Instance.Initialize();

            // Same grid conversion as InitEditMode, repeated here because InitEditMode configures
            // the grid only when m_engineCreated is already true.
            m_engineControl.SetGridParameters(true, OMScene.GridMajorSpacing, OMScene.GridSize / GraphicResourceProvider.DisplayUnitConversionRate,
                             Color.FromArgb(OMScene.GridMajorColor), Color.FromArgb(OMScene.GridColor));

            // Runs only after the engine and the graphic resources are initialized. The
            // background, cameras and the split or single layout are applied after it.
            m_sceneObjectManager.BuildEditorScene();
            
            BCScene.SetBackground( false );
            SceneViewManager.InitActiveCameras();

            if (this.DisplayType == SceneWindowDisplayType.Split)
            {
                SceneViewManager.SetSplitView();
            }
            else
            {
                SceneViewManager.SetSingleView();
            }

            // Setting the mode through the property also sends it to the engine and publishes it,
            // and records the previous mode in m_lastEngineMode.
            EngineMode = IrrlichtMode.Edg;

            // Base handling runs last, after the scene is fully set up.
            base.OnShown(e);
        }
        /// <summary>
        /// Check whether history is enabled.
        /// </summary>
        public bool IsHistoryEnabled
        {
            // History is available only with a loaded document and a stopped simulation.
            get { return this.m_dsp.DocumentPort.IsLoaded && m_asp.IsSimulationStopped(); }
        }
        /// <summary>
        /// Created in the constructor and set to null in EditorDispose.
        /// </summary>
        private ADK.UI.ActionHistory m_history;
        /// <summary>
        /// Gets the actions history.
        /// </summary>
        public ADK.UI.ActionHistory History
        {
            get { return m_history; }
        }
        /// <summary>
        /// Get paths-template based on actions information and action's context.
        /// </summary>
        /// <returns>Paths-template.</returns>
        public ADK.UI.ActionHistoryPath GetRootPath()
        {
            throw new NotSupportedException();
        }
    	/// <summary>
        /// Get context of action according to the action's past.
        /// </summary>
        /// <param name="path">Action's path-template.</param>
        /// <returns>Action's context.</returns>
        public object GetContextByRootPath(ADK.UI.ActionHistoryPath path)
        {
            // Resolves an action path to the property-grid object it acts on. The first segment
            // names a collection, the second is an index into it, and for resources a third
            // segment "SeizeArea" selects the seize area. For example, Resource, 2, SeizeArea
            // returns the seize area of the third resource. An unknown root, a non-numeric or
            // out-of-range index, or a missing second segment gives null.
            BCSceneObjectBase cb=null;
            string root = path.Path;
            if (path.Next != null)
            {
                string childPath = path.Next.Path;
                int id = 0;
                try
                {
                    id = Convert.ToInt32(path.Next.Path);
                }
                catch
                {
                    return null;
                }
                // Negative indexes are clamped to 0, so "-3" resolves to the first element.
                id = Math.Max(0, id);
                switch (root)
                {
                    case "StaticGraphicsObject":
                        if (id < OMScene.StaticGraphicObjects.Count)
                        {
                            cb = this.SceneObjectManager.GetBClass(OMScene.StaticGraphicObjects[id].ID);
                        }
                        break;
                    case "Station":
                        if (id < OMScene.Stations.Count)
                        {
                            cb = this.SceneObjectManager.GetBClass(OMScene.Stations[id].ID);
                        }
                        break;
                    case "Entity":
                        if (id < OMScene.EntityTypes.Count)
                        {
                            cb = this.SceneObjectManager.GetBClass(OMScene.EntityTypes[id].ID);
                        }
                        break;
                    case "GlobalVariable":
                        if (id < OMScene.GlobalVariables.Count)
                        {
                            cb = this.SceneObjectManager.GetBClass(OMScene.GlobalVariables[id].ID);
                        }
                        break;
                    case "Resource":
                        if (id < OMScene.Resources.Count)
                        {
                            Resource r = OMScene.Resources[id];
                            // Without a third segment the resource itself is used; any third
                            // segment other than "SeizeArea", or a resource without a seize, gives
                            // null.
                            if (path.Next.Next == null)
                            {
                                cb = this.SceneObjectManager.GetBClass(r.ID);
                            }
                            else if (path.Next.Next.Path == "SeizeArea" && r.Seize != null)
                            {
                                cb = this.SceneObjectManager.GetBClass(r.Seize.ID);
                            }
                        }
                        break;
                    case "Queue":
                        if (id < OMScene.Queues.Count)
                        {
                            cb = this.SceneObjectManager.GetBClass(OMScene.Queues[id].ID);
                        }
                        break;
                    case "Storage":
                        if (id < OMScene.Storages.Count)
                        {
                            cb = this.SceneObjectManager.GetBClass(OMScene.Storages[id].ID);
                        }
                        break;
                    case "Route":
                        if (id < OMScene.Routes.Count)
                        {
                            cb = this.SceneObjectManager.GetBClass(OMScene.Routes[id].ID);
                        }
                        break;
                    case "Camera":
                        if (id < OMScene.Cameras.Count)
                        {
                            cb = this.SceneObjectManager.GetBClass(OMScene.Cameras[id].ID);
                        }
                        break;
                    case "Light":
                        if (id < OMScene.Lights.Count)
                        {
                            cb = this.SceneObjectManager.GetBClass(OMScene.Lights[id].ID);
                        }
                        break;
                }
            }
            if (cb != null)
            {
                return cb.PGWObject;
            }
            return null;
        }
    	/// <summary>
        /// Get value form collection of elements by path.
        /// </summary>
        /// <param name="elements">Action's documents.</param>
        /// <param name="path">Action's path.</param>
        /// <returns>Action's value.</returns>
        public object GetElementByPath(ISceneElement[] elements, ADK.UI.ActionHistoryPath path)
        {
            // Unlike GetContextByRootPath, the number is matched against each element's Index
            // property, not its position in the array. Path "3" returns the first element whose
            // Index is 3, or null.
            int id = 0;
            try
            {
                id = Convert.ToInt32(path.Path);
            }
            catch
            {
                return null;
            }
            foreach (ISceneElement e in elements)
            {
                if (e.Index == id)
                {
                    return e;
                }
            }
            return null;
        }

        /// <summary>
        /// Controls drawing of dirty state based on changes of revision (adding new or select old)
        /// </summary>
        int m_historyApplyChangesIndex = -1;
        /// <summary>
        /// Keeps Dirty equal to whether the current history step differs from the step saved at the
        /// last apply. Example: an apply at LastDoneIndex 4 stores 4; a new action moves to 5 and
        /// sets Dirty; an undo back to 4 clears it. Sealed updates change nothing.
        /// </summary>
        void m_history_Updated(ADK.UI.ActionHistory sender, ADK.UI.ActionHistoryUpdateType updateType)
        {
            switch (updateType)
            {
                case ADK.UI.ActionHistoryUpdateType.Cleared:
                    // If clearing left fewer steps than the saved index, the saved index falls
                    // back to -1.
                    if (m_historyApplyChangesIndex > m_history.Count - 1)
                    {
                        m_historyApplyChangesIndex = -1;
                    }
                    break;
                case ADK.UI.ActionHistoryUpdateType.New:
                case ADK.UI.ActionHistoryUpdateType.StepChanged:
                    if (m_historyApplyChangesIndex == History.LastDoneIndex)
                    {
                        if (base.Dirty)
                            base.Dirty = false;
                    }
                    else if (!base.Dirty)
                        base.Dirty = true;
                    break;
                case ADK.UI.ActionHistoryUpdateType.Sealed:
                    break;
            }
        }
        /// <summary>
        /// Occurs when user press "apply" button.
        /// </summary>
        /// <param name="result"></param>
        protected override void OnApplyChanges(ref ELDENIA.ADK.UI.PromptResult result)
        {
            // Only an OK result marks the current step as the clean point.
            if (result == ADK.UI.PromptResult.OK)
            {
                m_historyApplyChangesIndex = History.LastDoneIndex;
            }
            base.OnApplyChanges(ref result);
        }
		/// <summary>
        /// Occurs when window is closing. Destroy domain logic.
        /// </summary>
        /// <param name="e"></param>
        protected override void OnClosing(CancelEventArgs e)
        {
            // A running simulation that is not already stopping must be ended first. A completed
            // run is ended without asking; otherwise the user is asked, and No cancels closing.
            ArenaServiceProvider asp = ArenaServiceProvider.Instance;
            if (!asp.IsSimulationStopped() && !asp.IsSimulationStopInProgress)
            {
                if (asp.IsSimulationCompleted() ||
                    CReports.ReportInfo("Do you wish to end the model run and close the scene?", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                    == DialogResult.Yes) // Ok to destroy sim
                {
                    // m_closePrompt chooses between a normal stop through the menu handler and
                    // killing the run.
                    if (m_closePrompt)
                        asp.StopSimulationWithMenuHandler(this, EventArgs.Empty);
                    else
                        asp.KillSimulatioOnClosing();
                }
                else
                {
                    e.Cancel = true;
                }
            }

            // An open scene layout editor is closed together with this window, and its refusal
            // cancels this close. This step is skipped when closing is already cancelled.
            EditorWindow[] ewA = EditorWindowsServiceProvider.Instance.EditorWindows.GetEditorsByID("SceneLayout");
            if(ewA.Length>0 && !e.Cancel)
                e.Cancel = !ewA[0].CloseEditor(m_closePrompt);
            base.OnClosing(e);
        }
    	/// <summary>
        /// Occurs when window's help is invoked.
        /// </summary>
        /// <param name="hevent"></param>
        protected override void OnHelpRequested(HelpEventArgs hevent)
        {
            // Help uses the first selected object's help topic. It falls back to the scene window
            // overview page when there is no topic or the topic does not open.
            BCSceneObjectBase[] bAr = SceneObjectManager.SelectedObjects;
            if (bAr != null && bAr.Length > 0 && bAr[0].PGWObject != null)
            {
                string url = bAr[0].PGWObject.HelpTopic;
                if (url != null)
                {
                    hevent.Handled = ADK.UI.Services.CHelpServiceProvider.Instance.OpenContextHelp(url);
                }
            }
            if (!hevent.Handled)
            {
                hevent.Handled = ADK.UI.Services.CHelpServiceProvider.Instance.OpenContextHelp("Scene_Window_Overview.htm");
            }
        }



        #region Batch block
        /// <summary>
        /// Insert static graphic object to scene.
        /// </summary>
        /// <param name="xmlSimObjectDef">xml type.</param>
        /// <param name="position">Diplay object position.</param>
        /// <returns>Id static graphic object.</returns>
        public string CreateVisualizationObjectFromXml(string xmlSimObjectDef, Vector position)
        {
            // Creates a scene object from dropped XML. A simObject/name element with a type name
            // in its next sibling becomes a resource, entity, station, queue or storage. A
            // staticObject/name element followed by siblings for file type, anchor, scale and file
            // name becomes a static graphic. Empty input, an unknown structure or unparsable
            // values throw, and the new object's ID is returned.
            string id=null;
            if (!string.IsNullOrEmpty(xmlSimObjectDef))
            {
                XmlDocument doc = new XmlDocument();
                // With a null XmlResolver, no external entities or DTDs are fetched while parsing.
                doc.XmlResolver = null;
                doc.InnerXml = xmlSimObjectDef;
                
                XmlNode name=doc.SelectSingleNode(string.Format("//{0}/{1}", "simObject", "name"));
                if (name != null)
                {
                    string objectName = name.InnerText;
                    // The type is read by position, from the element right after name, not by
                    // element name.
                    XmlNode tp=name.NextSibling;
                    string typeStr=tp != null ? tp.InnerText : null;
                    VDCSimulationObjectType type;
                    // Enum.TryParse is case-sensitive here, so the type text must match a member
                    // name exactly; a numeric string is accepted as well.
                    if (!Enum.TryParse(typeStr, out type))
                    {
                        throw new Exception("Method failed due to invalid input 'type' parameter");
                    }
                    switch (type)
                    {
                        case VDCSimulationObjectType.Resource:
                            id=BCResource.ActionAdd(this, BCScene, objectName, false, position, Vector.Empty, 1);
                            break;
                        case VDCSimulationObjectType.Entity:
                            id=BCEntityType.ActionAdd(this, BCScene, objectName, false, position, Vector.Empty, 1);
                            break;
                        case VDCSimulationObjectType.Station:
                            id=BCLocation.ActionAdd(this, BCScene, objectName, false, position);
                            break;
                        case VDCSimulationObjectType.Queue:
                            id=BCQueue.ActionAdd(this, BCScene, objectName, false, position, Vector.Empty, 1);
                            break;
                        case VDCSimulationObjectType.Storage:
                            id = BCStorage.ActionAdd(this, BCScene, objectName, false, position, Vector.Empty, 1);
                            break;
                        default:
                            throw new Exception("Method doesn't implement yet creation of '" + typeStr + "' object type.");
                    }
                }
                else if((name=doc.SelectSingleNode(string.Format("//{0}/{1}", "staticObject", "name")))!=null)
                {
                    string objectName = name.InnerText;
                    XmlNode rs = name.NextSibling;
                    string fileType;
                    Vector anchor;
                    double scale;
                    string fileName;
                    // The four values must follow name in this order. Any missing sibling or
                    // unparsable value turns into one invalid-scheme exception.
                    try
                    {
                        fileType = rs.InnerText;
                        rs = rs.NextSibling;
                        anchor = Vector.Empty;
                        anchor.FromString(rs.InnerText);
                        rs = rs.NextSibling;
                        scale = Double.Parse(rs.InnerText);
                        rs = rs.NextSibling;
                        fileName = rs.InnerText;
                    }
                    catch
                    {
                        throw new Exception("Method failed due to invalid input xml scheme");
                    }
                    ResourceType type;
                    if (!Enum.TryParse(fileType, out type))
                    {
                        throw new Exception("Method failed due to invalid input 'type' parameter");
                    }
                    id = BCStaticGraphicsObject.ActionAdd(this, BCScene, objectName,
                            type, position, anchor, scale, fileName);
                }
                else
                {
                    throw new Exception("Method failed due to invalid input xml scheme");
                }
                doc = null;
            }
            else
            {
                throw new Exception("Method failed due to empty input xml string");
            }
            return id;
        }
        #region simulation mode
        void InitSimulationMode()
        {
            // Simulation setup needs the engine; without it the mode switch fails with an
            // exception.
            if (m_asp.Engine == null)
            {
                throw new Exception("Simulation engine not initialized!");
            }

            // Per-replication setup waits for ReplicationChanged, and InitSimulation itself runs
            // only when the replication number becomes 1.
            SubscribeEvents();

            //If the current replication number has beeen changed, initialize new replication once again
            m_asp.Engine.State.ReplicationChanged += new EventHandler(this.State_ReplicationChanged);
        }

        private void State_ReplicationChanged(object sender, EventArgs e)
        {
            if (m_asp.Engine != null && m_asp.Engine.State.Replication == 1)
            {
                this.InitSimulation();
            }
        }

        void InitSimulation()
        {
            // Order matters: the mode and multi view come first, then each kind of object is bound
            // to its runtime counterpart, then objects switch to simulation visuals, and only then
            // does the first Batch transaction open at time 0.
            EngineMode = IrrlichtMode.Edg;

            SceneViewManager.SetMultiView();

            InitResourceAnimation();
            InitGlobalVariablesAnimation();
            InitQueuesAnimation();
            InitRoutesAndStationsAnimation();
            InitStoragesAnimation();
            SwitchVRLToSimMode();
            Batch.Instance.BeginTransaction(0);
        }

        void FinishSimulation()
        {
            // The open transaction is closed before handlers are removed and runtime entities are
            // deleted.
            Batch.Instance.EndTransaction();
            UnsubscribeEvents();
            DeleteAllEntities();
            UnsubscribeGlobalVarialbleExpressions();
            StatusBarServiceProvider.Instance.ResetApplication();
        }
        void FinishSimulationMode()
        {
            if (m_asp.Engine != null)
            {
                // Runs only when an engine exists, so it can be called from dispose and from
                // ModeChangeHandler whatever the mode.
                FinishSimulation();
                m_asp.Engine.State.ReplicationChanged -= new EventHandler(this.State_ReplicationChanged);
            }
        }

        private void DeleteAllEntities()
        {
            // Both the engine nodes and the scene's Entities list are cleared; AddEntity fills the
            // list again during the next run.
            this.SceneObjectManager.RemoveEntitiesFromScene();
            Scene.Data.Entities.Clear();
        }

        private void UnsubscribeGlobalVarialbleExpressions()
        {
            // Each global variable business object drops its binding to a runtime status
            // expression.
            BCGlobalVariable[] gvs = m_sceneObjectManager.GetGlobalVariables();
            if(gvs != null && gvs.Length> 0)
            {
                foreach (var gv in gvs)
                {
                    gv.UnassignEventHandler();
                }
            }
        }


        private void DeleteAllTransporterUnits()
        {
            // All IDs are collected before anything is removed, then each object still known to
            // the manager is removed, and finally every transporter's unit list is emptied.
            List<string> ids = new List<string>();
            foreach (Transporter t in Scene.Data.Transporters)
            {
                foreach (TransporterUnit tu in t.TransporterUnits)
                {
                    ids.Add(tu.ID);
                }
            }
            foreach (var id in ids)
            {
                if (this.SceneObjectManager.Contains(id))
                {
                    this.SceneObjectManager.RemoveObject(id);
                }
            }

            foreach( Transporter t in Scene.Data.Transporters)
            {
				t.TransporterUnits.Clear();
            }
        }
        #endregion

        #region Event subscribe

        void SubscribeEvents()
        {
            // SystemCleared and SystemRestarted share OnSystemClearedEvent. UnsubscribeEvents
            // removes exactly this set.
            RuntimeState ss = m_asp.Engine.State;
            ss.TimeEvent += new TimeEventHandler(state_TimeEvent);
            ss.SystemCleared += new EventHandler(OnSystemClearedEvent);
            ss.SystemRestarted += new EventHandler(OnSystemClearedEvent);
            m_asp.Engine.RunReplicationChanged += new Action<SimulationEngine, RunReplication>(state_RunReplicationChanged);

            ss.Entities.ObjectChanged += new ObjectChangedEventHandler(Entities_ObjectChange);
            ss.Resources.ObjectChanged += new ObjectChangedEventHandler(Resources_ObjectChange);

            m_asp.Engine.Properties.TimeUnitsPerFrameChanged += new EventHandler(Properties_TimeUnitsPerFrameChanged);
        }

        private void Properties_TimeUnitsPerFrameChanged(object sender, EventArgs e)
        {	
			// A speed change during a run is applied at once; at other times it is picked up when
			// the run mode becomes Running.
			if (m_asp.Engine != null && m_asp.Engine.RunMode == RunMode.Running)
                SetAnimationSpeed();
        }

        void UnsubscribeEvents()
        {
            if (m_asp.Engine != null)
            {
                RuntimeState ss = m_asp.Engine.State;
                ss.TimeEvent -= new TimeEventHandler(state_TimeEvent);
                ss.SystemCleared -= new EventHandler(OnSystemClearedEvent);
                ss.SystemRestarted -= new EventHandler(OnSystemClearedEvent);
                m_asp.Engine.RunReplicationChanged -= new Action<SimulationEngine, RunReplication>(state_RunReplicationChanged);

                ss.Entities.ObjectChanged -= new ObjectChangedEventHandler(Entities_ObjectChange);
                ss.Resources.ObjectChanged -= new ObjectChangedEventHandler(Resources_ObjectChange);
                m_asp.Engine.Properties.TimeUnitsPerFrameChanged -= new EventHandler(Properties_TimeUnitsPerFrameChanged);
            }
        }
        #endregion

        #region anomation speed setting
        private void SetAnimationSpeed()
        {
            // Non-real-time speed is model time units per frame divided by seconds per frame: 0.5
            // units per 0.05 seconds gives 10. In real time mode it is VisualizationSpeed over the
            // seconds in one base unit: speed 60 with a minutes base gives 1, and with hours about
            // 0.0167.
            double numerator = m_asp.Engine.Properties.TimeUnitsPerFrame;
            double denominator = m_asp.Engine.Properties.SecondsPerFrame;

            if (m_asp.Engine.Properties.RealTimeMode)
            {
                m_engineControl.SetSpeed(
                    (double)m_asp.Engine.Properties.VisualizationSpeed /
                    GetReferenceTimeUnitRate(m_asp.Engine.Properties.BaseTimeUnits));
            }
            else
            {
                m_engineControl.SetSpeed(numerator / denominator);
            }
        }
        /// <summary>
        /// Gets requested animation speed: model time units per frame divided by seconds per frame,
        /// or the visualization speed per base time unit in real time mode.
        /// </summary>
        public double RequestedSpeed
        {
            get
            {
                // Same formula as SetAnimationSpeed, exposed so state_TimeEvent can pass it to
                // entity transfer timing.
                SimulationProperties p=m_asp.Engine.Properties;
                double numerator = p.TimeUnitsPerFrame;
                double denominator = p.SecondsPerFrame;

                if (p.RealTimeMode)
                {
                    return
                        (double)p.VisualizationSpeed /
                        GetReferenceTimeUnitRate(p.BaseTimeUnits);
                }
                else
                {
                    return numerator / denominator;
                }
            }
        }
        #endregion

        /// <summary>
        /// Switch BCSceneObjects to Edit visualization mode (switch to common mode and switch navigation state (expandable, selectable))
        /// </summary>
        /// <param name="batch"></param>
        public void SwitchVRLToEditMode(Batch batch)
        {
            // Each business object queues its changes on the given batch; the engine gets them
            // when the batch runs.
            foreach (BCSceneObjectBase ob in this.SceneObjectManager.GetBClasses())
            {
                ob.SwitchToEditMode(batch);
            }
        }
        /// <summary>
        /// Switch BCSceneObjects to Edit visualization mode (switch to common mode and switch navigation state (expandable, selectable))
        /// </summary>
        public void SwitchVRLToEditMode()
        {
            // Uses the shared batch and runs it, so all objects switch in one pass.
            Batch b = Batch.Instance;
            SwitchVRLToEditMode(b);
            b.Run();
        }
        /// <summary>
        /// Switch BCSceneObjects to Simulation visualization mode (switch to simulation mode (entity movement)).
        /// </summary>
        /// <param name="batch"></param>
        public void SwitchVRLToSimMode(Batch batch)
        {
            foreach (BCSceneObjectBase ob in this.SceneObjectManager.GetBClasses())
            {
                ob.SwitchToSimMode(batch);
            }
        }
        /// <summary>
        /// Switch BCSceneObjects to Simulation visualization mode (switch to simulation mode (entity movement)).
        /// </summary>
        public void SwitchVRLToSimMode()
        {
            // The grid is hidden and transfer tracking is reset before objects switch to
            // simulation visuals.
            this.m_engineControl.HideGrid();
            Batch b = Batch.Instance;
            EntityTransferInfo.Reset();
            SwitchVRLToSimMode(b);
            b.Run();
        }
        #region simulator messages
        /// <summary>
        /// Occurs when the resource object has been changed by simulation, for example when the resource was created by trigger component.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param>
        private void Resources_ObjectChange(object sender, ObjectChangeEventArgs args)
        {
            // Runtime events can arrive on another thread, so they are reposted to the UI thread
            // with BeginInvoke and handled there. Only Added changes are acted on.
            if (InvokeRequired)
            {
                BeginInvoke(new ObjectChangedEventHandler(Resources_ObjectChange), new object[] { sender, args });
                return;
            }
            try
            {
                switch (args.ChangeType)
                {
                    case ObjectChangeType.Added:
                        AddResource((ELDENIA.Arena.SimanDataProvider.Resource)args.Object);
                        break;
                }
            }
            catch (Exception x)
            {
                CReports.ReportError(x);
            }
        }
        /// <summary>
        /// Occurs when the entity object has been changed by simulation, for example when the entity was created by trigger component.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param>
        private void Entities_ObjectChange(object sender, ObjectChangeEventArgs args)
        {
            // Same marshalling as for resources; each added runtime entity gets a new scene entity
            // through AddEntity.
            if (InvokeRequired)
            {
                BeginInvoke(new ObjectChangedEventHandler(Entities_ObjectChange), new object[] { sender, args });
                return;
            }
            try
            {
                switch (args.ChangeType)
                {
                    case ObjectChangeType.Added:
                        AddEntity((ELDENIA.Arena.SimanDataProvider.Entity)args.Object);
                        break;
                }
            }
            catch (Exception x)
            {
                CReports.ReportError(x);
            }
        }
        /// <summary>
        /// Occurs when the transporter object has been changed by simulation, for example when the units were created for the new transporter.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param>
        private void Transporter_ObjectChange(object sender, ObjectChangeEventArgs args)
        {
            // Same marshalling; each added transporter gets its scene units created or reused
            // through CreateTransporterUnits.
            if (InvokeRequired)
            {
                BeginInvoke(new ObjectChangedEventHandler(Transporter_ObjectChange), new object[] { sender, args });
                return;
            }
            try
            {
                switch (args.ChangeType)
                {
                    case ObjectChangeType.Added:
                        CreateTransporterUnits((ELDENIA.Arena.SimanDataProvider.Transporter)args.Object);
                        break;
                }
            }
            catch (Exception x)
            {
                CReports.ReportError(x);
            }
        }
        /// <summary>
        /// Occurs when simulation time has been changed, generally this ocurr on each simulation step. Make new transaction in engine.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param>     
        private void state_TimeEvent(object sender, TimeEventArgs args)
        {
            // Running entity transfers are advanced with the new time and the requested speed
            // before the transaction boundary.
            if (EntityTransferInfo.InTransfer)
            {
                EntityTransferInfo.UpdateTransferTime(args.Time, this.RequestedSpeed);
            }

            // Close(end) previous transaction BEFORE opening new one for current step
            Batch.Instance.EndTransaction();
            Batch.Instance.BeginTransaction(args.Time);

        }
        /// <summary>
        /// Occurs when simulation replication has been changed; after the whole run has completed, the engine transaction is finished.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="state"></param>
        private void state_RunReplicationChanged(SimulationEngine sender, Arena.SimanDataProvider.RunReplication state)
        {
            // Only Completed closes the transaction; other replication states are ignored.
            if (state == RunReplication.Completed)
            {
                // Close(end) transaction after all the simulation is completed
                Batch.Instance.EndTransaction();
            }
        }
        /// <summary>
        /// Occurs when the simulation system has been cleared or restarted (by running of new replication for example)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="args"></param>
        private void OnSystemClearedEvent(object sender, EventArgs args)
        {
            // Every scene resource that has a business object is reinitialized, then the batch
            // restarts at time 0, as at the start of a run.
            if (InvokeRequired)
            {
                BeginInvoke(new EventHandler(this.OnSystemClearedEvent), new object[] { sender, args });
                return;
            }
            BCResource br;
            foreach (Resource r in Scene.Data.Resources)
            {
                br=(BCResource)m_sceneObjectManager.GetBClass(r.ID);
                if (br != null)
                    br.InitResource();
            }

            // Close(end) transaction and start over for clear system condition
            Batch.Instance.EndTransaction();
            Batch.Instance.BeginTransaction(0);
        }

        /// <summary>
        /// Return queue name if entity is located in queue.
        /// </summary>
        /// <param name="simIndex">Index (number) of entity.</param>
        /// <returns>Queue name if entity is located in queue, else empty string.</returns>
        private string IsEntityInQueue(int simIndex)
        {
            // Returns the queue name only when the entity's last container is a queue holding more
            // than one entity and the entry at index Count - 1 has this number. With one entity in
            // the queue, no engine, or any other container, the result is an empty string.
            if (m_asp.Engine != null)
            {
                RuntimeState ss = m_asp.Engine.State;
                Arena.SimanDataProvider.Entity e = ss.Entities[simIndex];
                if (e.LastContainer is Arena.SimanDataProvider.Queue)
                {
                    if (((Arena.SimanDataProvider.Queue)e.LastContainer).Count > 1)
                    {
                        Arena.SimanDataProvider.Queue q = (Arena.SimanDataProvider.Queue)e.LastContainer;
                        if (q[q.Count - 1].Number == simIndex)
                        {
                            return ((Arena.SimanDataProvider.Queue)e.LastContainer).Name;
                        }
                    }
                }
            }
            return "";
        }
        #endregion

        #region Initialize animations
        /// <summary>
        /// Associates a simulation resource with its scene resource.
        /// </summary>
        private void AddResource(Arena.SimanDataProvider.Resource r)
        {
            // Matched by Arena name. A runtime resource with no scene resource or no business
            // object is ignored.
            Resource res = Scene.Data.Resources.GetByArenaName<Resource>(r.Name);
            if (res != null && this.SceneObjectManager.Contains(res.ID) )
            {
                ((BCResource)GetBClass(res.ID)).AssignEventHandler(r);
            }

        }
        private void CreateTransporterUnits(Arena.SimanDataProvider.Transporter t)
        {
            Transporter trans = Scene.Data.Transporters.GetByArenaName<Transporter>(t.Name);
            if (trans == null)
            {
                return;
            }

            TransporterUnit gp;
            BCTransporterUnit gbc;
            // Units are read with indexes 1 to Count inclusive. Each one is matched to a scene
            // unit by simulation number. A missing scene unit or business object is created, and
            // the event handler is assigned in every case.
            for (int i = 1; i <= t.Units.Count; i++)
            {
                var su = t.Units[i];
                gp = trans.TransporterUnits.GetBySimIndex(su.Number);
                if (gp == null)
                {
                    gp = trans.TransporterUnits.Add(su.Number);
                    gbc = (BCTransporterUnit)this.SceneObjectManager.Add_OM_VRL_Object(gp);
                }
                else
                {
                    gbc = (BCTransporterUnit)GetBClass(gp.ID);
                    if (gbc == null)
                    {
                        gbc = (BCTransporterUnit)this.SceneObjectManager.Add_OM_VRL_Object(gp);
                    }
                }

                gbc.AssignEventHandler(su);
            }
        }

        private void InitResourceAnimation()
        {
			// Binds by name, ignoring case. Runtime resources are indexed by lower-case name,
			// blank names are skipped, and a later duplicate replaces an earlier one. Each scene
			// resource with a match is unfiltered, and its runtime seize gets Shift when the scene
			// seize has a line.
			Dictionary<string, Arena.SimanDataProvider.Resource> smResChecklist = new Dictionary<string, Arena.SimanDataProvider.Resource>();

            RuntimeState smState = m_asp.Engine.State;
            string smObjectName;

            foreach (Arena.SimanDataProvider.Resource rc in smState.Resources.Values)
            {
                smObjectName = rc.Name;
                if (!String.IsNullOrWhiteSpace(smObjectName))
                {
                    smResChecklist[smObjectName.ToLower()] = rc;
				}
			}
            foreach ( Resource r in Scene.Data.Resources)
            {
                smObjectName = r.Name.ToLower();
                if ( smResChecklist.ContainsKey( smObjectName ) )
                {
					Arena.SimanDataProvider.Resource smObj = smResChecklist[ smObjectName ];
                    smObj.Filtered = false;
                    if (r.Seize != null && r.Seize.Line != null)
                    {
						// shift entity if they collide in HoldingArea;
                        smObj.Seize.Shift = true;
                    }
                }
			}
        }

        private void InitRoutesAndStationsAnimation()
        {
			// Stations are matched the same way. Every scene route whose two ends both resolve to
			// runtime stations gets a new unfiltered route path in the runtime paths; a route with
			// a missing end or an unknown station is skipped.
			Dictionary<string, Arena.SimanDataProvider.Station> smStLookup = new Dictionary<string, Arena.SimanDataProvider.Station>();
			
			RuntimeState smState = m_asp.Engine.State;
            Paths smPaths = smState.Paths;
            string smObjectName;

            foreach (Arena.SimanDataProvider.Station st in smState.Stations.Values)
            {
                smObjectName = st.Name;
                if (!String.IsNullOrWhiteSpace(smObjectName))
                {
                    smStLookup[smObjectName.ToLower()] = st;
                }                
            }
            foreach (Station s in Scene.Data.Stations)
            {
                smObjectName = s.Name.ToLower();
                if (smStLookup.ContainsKey(smObjectName))
                {
                    SmObject smObj = smStLookup[smObjectName];
                    smObj.Filtered = false;
                }
                
            }
            foreach (Route r in Scene.Data.Routes)
            {
                if (r.FromLocation != null && r.ToLocation != null)
                {
                    string from = r.FromLocation.Name.ToLower();
                    string to = r.ToLocation.Name.ToLower();
					if ( smStLookup.ContainsKey( from ) && smStLookup.ContainsKey( to ) )
					{
						Arena.SimanDataProvider.Path path = new Arena.SimanDataProvider.Path( smStLookup[ from ], smStLookup[ to ], PathType.Route );
						path.Filtered = false;
						smPaths.Add( path );
					}
                }
            }
        }

        private void InitQueuesAnimation()
        {
			// Queues are matched the same way. Each match gets the scene queue's maximum arrival
			// time converted to base time units: 2 hours with a minutes base gives 2 * 3600 / 60 =
			// 120.
			Dictionary<string, Arena.SimanDataProvider.Queue> smQueChecklist = new Dictionary<string, Arena.SimanDataProvider.Queue>();
			
			RuntimeState smState = m_asp.Engine.State;
            string smObjectName;
			
            foreach (Arena.SimanDataProvider.Queue sq in smState.Queues.Values)
            {
                smObjectName = sq.Name;
                if (!String.IsNullOrWhiteSpace(smObjectName))
                {
                    smQueChecklist[smObjectName.ToLower()] = sq;
                }
            }
            foreach (Queue q in Scene.Data.Queues)
            {
                smObjectName = q.Name.ToLower();
                if (smQueChecklist.ContainsKey(smObjectName))
                {
                    var smQueue = smQueChecklist[smObjectName];
                    smQueue.Filtered = false;
                    smQueue.ArrivalTime = q.MaxArrivalTime * GetTimeUnitConversionRate( 
                        ArenaServiceProvider.Instance.Engine.Properties.BaseTimeUnits,
                        q.MaxArrivalTimeUnits );
                }
            }
        }

        private void InitStoragesAnimation()
        {
            // Storages are matched the same way and only unfiltered.
            Dictionary<string, Arena.SimanDataProvider.Storage> smStrChecklist = new Dictionary<string, Arena.SimanDataProvider.Storage>();

            RuntimeState smState = m_asp.Engine.State;
            string smObjectName;

            foreach (Arena.SimanDataProvider.Storage sg in smState.Storages.Values)
            {
                smObjectName = sg.Name;
                if (!String.IsNullOrWhiteSpace(smObjectName))
                {
                    smStrChecklist[smObjectName.ToLower()] = sg;
                }
            }
            foreach (Storage q in Scene.Data.Storages)
            {
                smObjectName = q.Name.ToLower();
                if (smStrChecklist.ContainsKey(smObjectName))
                {
                    var smObj = smStrChecklist[smObjectName];
                    smObj.Filtered = false;
                }
            }
        }

        private void InitGlobalVariablesAnimation()
        {
            // A global variable with an expression is bound to the first runtime status expression
            // with identical text and a negative ObjId. The inner loop stops after binding, and a
            // variable without a business object is not bound.
            foreach (GlobalVariable gv in Scene.Data.GlobalVariables)
            {
                if (!String.IsNullOrWhiteSpace(gv.Expression))
                {
                    foreach (var se in m_asp.Engine.State.StatusExpressions)
                    {
                        if (se.Value.Expression == gv.Expression && se.Key.ObjId < 0)
                        {
                            if (this.SceneObjectManager.Contains(gv.ID))
                            {
                                ((BCGlobalVariable)this.SceneObjectManager.GetBClass(gv.ID)).AssignEventHandler(se.Value);
                                break;
                            }
                        }
                    }
				}
			}
        }

        #endregion
        /// <summary>
        /// Create new entity based on simmanager entity information.
        /// </summary>
        /// <param name="smEntity"></param>
        private void AddEntity(Arena.SimanDataProvider.Entity smEntity)
        {
            // The scene entity is named "Entity " plus the runtime number, for example "Entity 7",
            // and uses the default entity template. SimIndex links it back to the runtime entity.
            Entity entity = Scene.Data.Entities.Add("Entity " + smEntity.Number, BCSceneNodeTemplate.GetDefaultTemplate(Scene.Data, VDCSimulationObjectType.Entity));
            entity.SimIndex = smEntity.Number;
            BCEntity bcEntity = new BCEntity(entity);
            this.SceneObjectManager.Add_OM_VRL_Object(bcEntity);
            bcEntity.AssignEventHandler(smEntity);
        }

        /// <summary>
        /// Get time rate between two individually time units.
        /// </summary>
        /// <param name="referenceUnit">Model time base.</param>
        /// <param name="currentUnit">Simulation time units.</param>
        /// <returns>Current time / time base.</returns>
        public static double GetTimeUnitConversionRate(EngineTimeUnits referenceUnit, EngineTimeUnits currentUnit)
        {
            // Ratio of seconds per current unit to seconds per reference unit: hours against a
            // minutes base give 3600 / 60 = 60.
            return GetReferenceTimeUnitRate(currentUnit) / GetReferenceTimeUnitRate(referenceUnit);
        }
        /// <summary>
        /// Get time rate between two individually time units.
        /// </summary>
        /// <param name="referenceUnit">Model time base.</param>
        /// <param name="currentUnit">Object time units.</param>
        /// <returns>Current time / time base.</returns>
        public static double GetTimeUnitConversionRate(EngineTimeUnits referenceUnit, TimeUnits currentUnit)
        {
            // The TimeUnits value is cast to EngineTimeUnits, so both enums must use the same
            // numeric value for the same unit.
            return  GetReferenceTimeUnitRate((EngineTimeUnits)currentUnit) / GetReferenceTimeUnitRate(referenceUnit);
        }
        /// <summary>
        /// Get rate (seconds) of time unit.
        /// </summary>
        /// <param name="unit">Time unit.</param>
        /// <returns>Rate of time unit.</returns>
        public static double GetReferenceTimeUnitRate(EngineTimeUnits unit)
        {
            // Seconds per unit: 1, 60, 3600 or 86400. Any other unit counts as 1.
            int num = 1;
            switch (unit)
            {
                case EngineTimeUnits.Seconds:
                    num = 1;
                    break;
                case EngineTimeUnits.Minutes:
                    num = 60;
                    break;
                case EngineTimeUnits.Hours:
                    num = 3600;
                    break;
                case EngineTimeUnits.Days:
                    num = 86400;
                    break;
            }
            return num;
        }
        #endregion

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">Flag of disposing.</param>
        protected override void Dispose(bool disposing)
        {
            // Editor cleanup runs before the container and the base are disposed, while the engine
            // control is still referenced.
            EditorDispose(disposing);
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Creates the engine control docked to fill the window and wires its drag and focus
        /// events, which EditorDispose removes. The window title is EditorWindowID.
        /// </summary>
        private void InitializeComponent()
        {
            this.m_engineControl = new EngineLibrary.EngineLibraryControl();
            this.m_engineControl.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_engineControl.Location = new System.Drawing.Point(0, 0);
            this.m_engineControl.Name = "engineLibraryControl1";
            this.m_engineControl.Size = new System.Drawing.Size(631, 336);
            this.m_engineControl.TabIndex = 0;
            this.m_engineControl.DragOver += new System.Windows.Forms.DragEventHandler(this.SceneWindow_DragOver);
            this.m_engineControl.LostFocus += new System.EventHandler(this.SceneWindow_LostFocus);
            this.m_engineControl.DragDrop += new System.Windows.Forms.DragEventHandler(this.SceneWindow_DragDrop);
            this.Controls.Add(this.m_engineControl);
            this.components = new System.ComponentModel.Container();
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoApply = true;
            this.Text = EditorWindowID;
        }
    }
}
