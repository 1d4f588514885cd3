/*
 * Wraps a Camera from the scene design model as a business object that owns a render node
 * (CameraNode) and keeps that node's lock, selection, transparency, frustum and active-view index
 * in step with the data. Data edits arrive through OnPropertyChanged, where position, target and
 * FOV changes rebuild the node. The Set* methods push settings to the node through a Batch, and
 * some of them run it at once. m_index is shared by SetCameraActive, SetCamera and UpdateIndex and
 * reused by the parameterless SetCamera. ActionAdd, ActionRemove and ActionUpdateCamera register
 * do/undo delegate pairs with the action history and publish a DataAccess_ObjectModified state for
 * each change.
 */
namespace ELDENIA.Arena.Logic
{
    using System;
    using System.Drawing;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Windows.Forms;

    using ELDENIA.Arena3D.Design;
    using ELDENIA.Arena.UI.Services;
    using ELDENIA.Arena.UI.Services.Visualization;
    using ELDENIA.Arena.UI.Visualization;
    using ELDENIA.Arena.UI.ToolWindows.Visualization;
    using ELDENIA.Arena.UI.Visualization.States;
    using ELDENIA.Arena.UI.Visualization.Rendering;
    using ELDENIA.DataStore.Engine;
    using ELDENIA.DataStore.Common;
    using EngineLibrary;
    using ELDENIA.ADK.Utility;
    using ELDENIA.ADK.UI;
    using ELDENIA.ADK.UI.BusinessClasses;
    using ELDENIA.ADK.UI.Editors;
    using ELDENIA.ADK.UI.Services;
    using ELDENIA.ADK.UI.States;
    using ELDENIA.ADK.UI.Registration;
    using ELDENIA.ADK.UI.Actions.Factories;
    using ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic;
    using ELDENIA.ADK.UI.ToolWindows;
    using VIEW_TYPE = ELDENIA.Arena.UI.Visualization.SceneWindowDisplayType;

    using ELDENIA.ADK.DataMgmt;

    [BusinessClass("ELDENIA.Arena3D.Design.Camera")]
    public class BCCamera : BCSceneObjectBase
    {
        /// <summary>
        /// Near and far defaults are reapplied to perspective cameras by RescaleObject, and with
        /// the FOV default by ActionUpdateCamera when the camera type changes.
        /// </summary>
        public const double CAMERA_NEAR_DEFAULT = 1;
        public const double CAMERA_FAR_DEFAULT = 99999;
        public const double CAMERA_FOV_DEFAULT = 72;
        public const string DATA_CLASS = "Camera";
        public const string PREFIX_ICON_ARROW = "arrowprefix";
        /// <summary>
        /// Returned by IconKey: the ortho key for Ortho cameras, the perspective key for every
        /// other type.
        /// </summary>
        public const string ICON_ORTHO_KEY = "orthocamera";
        public const string ICON_PERSPECTIVE_KEY = "mayacamera";

        /// <summary>
        /// View index last passed to SetCameraActive, SetCamera(batch, type, index) or UpdateIndex;
        /// the parameterless SetCamera sends this value back to the node.
        /// </summary>
        protected int m_index;
        /// <summary>
        /// Set only by the constructors and handed to the CameraNode when CreateVrlNode builds it.
        /// </summary>
        protected bool m_NoMesh;

        #region BCSceneObjectBase Members
        /// <summary>
        /// Calls the base first, without passing parentID, then replaces m_vrlNode with a
        /// CameraNode that is initialised from Data before Create. Lock and selection can only be
        /// applied once Create has run.
        /// </summary>
        public override void CreateVrlNode(Batch batch, int parentID = -32768)
        {
            base.CreateVrlNode(batch);

            m_vrlNode = new CameraNode(batch, Data.Name, m_NoMesh);
            ((CameraNode)m_vrlNode).Init(this.Data);
          
            m_vrlNode.Create(batch, Data);

            // Check Locked, after created
            if (Data.IsLocked)
            {
                m_vrlNode.SetLock(batch, Data.IsLocked);
            }

            // Check Selection
            if (this.Selected)
            {
                m_vrlNode.SetSelected(batch, true);
            }
        }

        /// <summary>
        /// A size refresh rebuilds the whole node through Recreate rather than adjusting the
        /// existing one.
        /// </summary>
        public override void RefreshApplicationObjectSize(Batch batch)
        {
            this.Recreate(batch);
        }
        #endregion

        /// <summary>
        /// Casts m_vrlNode to CameraNode, so CreateVrlNode must have run first; with no node the
        /// call throws a NullReferenceException. The index is stored only after the node call
        /// returns.
        /// </summary>
        public virtual void SetCameraActive(CAMERA_TYPE type, int index)
        {
            ((CameraNode)m_vrlNode).SetCameraActive(type, index);
            m_index = index;
        }

        public virtual void SetCamera(Batch batch, CAMERA_TYPE type, int index)
        {
            ((CameraNode)m_vrlNode).SetCamera(batch, type, index);
            m_index = index;
        }

        /// <summary>
        /// Sends every value explicitly from tmpCam and runs the shared batch at once. Width is
        /// truncated by the int cast, so 12.7 is sent as 12. m_index is not updated here.
        /// </summary>
        public virtual void SetCamera(Camera tmpCam, CAMERA_TYPE type, int index)
        {
             Batch batch = Batch.Instance;
            ((CameraNode)m_vrlNode).SetCamera(batch, type, tmpCam.Position, tmpCam.Target, (int)tmpCam.Width, tmpCam.Near, tmpCam.Far, tmpCam.FOV, index);
            batch.Run();
        }

        /// <summary>
        /// Always sends the Perspective type with the stored m_index, then runs the batch.
        /// </summary>
        public virtual void SetCamera()
        {
            Batch batch = Batch.Instance;
            ((CameraNode)m_vrlNode).SetCamera(batch, CAMERA_TYPE.Perspective, m_index);
            batch.Run();
        }

        /// <summary>
        /// Passes no batch and leaves m_index unchanged.
        /// </summary>
        public void SetPositionAndTarget(CAMERA_TYPE type, Vector position, Vector target, int index)
        {
            ((CameraNode)m_vrlNode).SetPositionAndTarget(type, position, target, index);
        }

        /// <summary>
        /// true gives alpha 80 of 255 (roughly a third opaque) and false gives fully opaque. Both
        /// use the same grey.
        /// </summary>
        public virtual void SetTransparency( bool flag)
        {
            int transp = flag ? 80 : 255;
            this.SetTransparency(transp);
        }

        private void SetTransparency(int transp)
        {
           // Only mesh slot 0 is recoloured.
           m_vrlNode.SetMeshColor(0, Color.FromArgb(transp, 188, 188, 188));
        }

        /// <summary>
        /// Position and target come from the view info. Near, far and FOV come from this camera's
        /// own data. Width is not copied. When cameraPosition is null, tmpCamera is left unchanged.
        /// </summary>
        public virtual void SaveCurentCameraSettings(Camera tmpCamera, CameraPositionInfo cameraPosition)
        {
            if (cameraPosition != null)
            {
                tmpCamera.Position = cameraPosition.Position.Clone();
                tmpCamera.Target = cameraPosition.Target.Clone();
                tmpCamera.Near = this.Data.Near;
                tmpCamera.Far = this.Data.Far;
                tmpCamera.FOV = this.Data.FOV;
            }
        }

        public void UpdateIndex(int index)
        {
            m_index = index;
        }

        /// <summary>
        /// Rebuilds the node first. Only in split display with view synchronisation off does it
        /// also make the perspective camera at index 1 active.
        /// </summary>
        public void UpdateRotation()
        {
            this.Recreate();
            bool isViewSynchronized = ((StateBoolean)CStateServiceProvider.Instance.GetState(typeof(Visualization_ViewSynchronization))).Value;
            if ((Vis3dServiceProvider.Instance.GetSceneWindowInstance().SceneViewManager.DisplayType == VIEW_TYPE.Split) &&
                  !isViewSynchronized)
            {
                //update keyboard focus
                this.SetCameraActive(CAMERA_TYPE.Perspective, 1);
            }
        }

        /// <summary>
        /// The highlight is skipped while IgnoreVrlUpdate is set, but frustum visibility still
        /// follows value whenever a node exists. The batch runs even when there is no node.
        /// </summary>
        public override void SetSelectedVrl(bool value)
        {
            Batch batch = Batch.Instance;


            // Set selected the Vrl node
            if (m_vrlNode != null && !this.IgnoreVrlUpdate)
            {
                m_vrlNode.SetSelected(batch, value);
            }

            if (m_vrlNode != null)
            {
                ((CameraNode)m_vrlNode).SetVisibleFrustrum(batch, value);
            }

            batch.Run();
        }

        /// <summary>
        /// Both branches deselect and then activate the perspective camera. Only the index depends
        /// on the display type: 1 in split view, 0 otherwise.
        /// </summary>
        public void UpdateFOVByTrackbar()
        {
            if (Vis3dServiceProvider.Instance.GetSceneWindowInstance().SceneViewManager.DisplayType == VIEW_TYPE.Split)
            {
                this.Selected = false;

                this.SetCameraActive(CAMERA_TYPE.Perspective, 1);
            }
            else
            {
                 this.Selected = false;

                this.SetCameraActive(CAMERA_TYPE.Perspective, 0);
            }

           
        }

        #region Business Class Member Overrides

        /// <summary>
        /// Position, target and FOV changes each trigger a full node rebuild through
        /// UpdateRotation. Far, Near, Width and Target2D are handled and not forwarded, so the base
        /// never sees them. Any other property goes to the base.
        /// </summary>
        public override void OnPropertyChanged(string propertyName)
        {
            // If VRL isn't init, or is forced to ignore key events (used in ActionUndoRedo)
            if (m_vrlNode == null || this.IgnoreVrlUpdate) return;

            switch (propertyName)
            {
                case "Target":
                case "Position":
                    this.UpdateRotation();
                    break;
                case "FOV":
                    this.UpdateRotation();
                    break;
                // These fall through to an empty case, so they produce no node update and no base
                // call.
                case "Far":
                case "Near":
                case "Width":
                case "Target2D":
                    break;

                default:
                    {
                        base.OnPropertyChanged(propertyName);
                    }
                    break;
            }
        }
        #endregion

        #region Constructors

        /// <summary>
        /// All constructors chain to the (DataMemberInfo, bool) overload, which is the only place
        /// m_NoMesh is set. The one-argument overload passes false.
        /// </summary>
        public BCCamera(Camera obj,bool noMesh = false)
            : this(new DataMemberInfo(obj),noMesh)
        {
        }

        public BCCamera(DataMemberInfo data):
            this(data,false)
        {
        }

        public BCCamera(DataMemberInfo data, bool noMesh)
            : base(data)
        {
            m_NoMesh = noMesh;
        }
        #endregion

        #region Public Properties

        /// <summary>
        /// Casts the base data to Camera. If the wrapped member is not a Camera, the cast throws
        /// InvalidCastException.
        /// </summary>
        public Camera Data
        {
            get
            {
                return (Camera)base.Data;
            }
        }
        public override string IconKey
        {
            get
            {
                if (this.Data.Type == CameraType.Ortho)
                {
                    return ICON_ORTHO_KEY;
                }
                else
                {
                    return ICON_PERSPECTIVE_KEY;
                }
            }
        }

        /// <summary>
        /// Ortho cameras report 9000 and every other type reports 8000.
        /// </summary>
        public override int SortingPriority
        {
            get
            {
                if (this.Data.Type == CameraType.Ortho)
                {
                    return 9000;
                }
                else
                {
                    return 8000;
                }
            }
        }
        #endregion

        #region Public Methods

        /// <summary>
        /// Does nothing unless IsStatusValid. Ortho cameras scale Width with a floor of 1.1 and pin
        /// Position.Z to 800. Perspective cameras have their target multiplied by conversionRate,
        /// their position kept clear of Z = 0, target and position held apart, and near and far
        /// reset to the defaults.
        /// </summary>
        public override void RescaleObject(double conversionRate)
        {
            if (IsStatusValid)
            {
                // Base
                base.RescaleObject(conversionRate);

                if (this.Data.Type == CameraType.Ortho)
                {
                    // For example, width 0.5 at rate 2 gives 1.0, which is raised to 1.1.
                    this.Data.Width = Math.Max(1.1, this.Data.Width * conversionRate);
                    this.Data.Position.Z = 800;
                }
                else
                {
                    // Position
                    Vector pos = this.Data.Position.Clone();
                    // Position is not multiplied by conversionRate here. When |Z| ≤ 1, each
                    // component moves one unit, up if it is positive and down otherwise. An exact
                    // zero therefore goes to -1, so (0, 3, 0.5) becomes (-1, 4, 1.5).
                    if (Math.Abs(pos.Z) <= 1)
                    {
                        pos.X += (pos.X > 0) ? 1 : -1;
                        pos.Y += (pos.Y > 0) ? 1 : -1;
                        pos.Z += (pos.Z > 0) ? 1 : -1;
                        this.Data.Position = pos;
                    }

                    // Target & Distance check
                    Vector target = this.Data.Target * conversionRate;
                    // Distance is measured from the possibly nudged position to the already scaled
                    // target.
                    double dist = Math.Sqrt(Math.Pow((target.X - pos.X), 2) + Math.Pow((target.Y - pos.Y), 2) + Math.Pow((target.Z - pos.Z), 2));
                    // A target within one unit is pushed along the same direction to a distance of
                    // 1.1. For example, position (0,0,2) and target (0,0,2.5) give dist 0.5 and
                    // ratio 2.2, so the target becomes (0,0,3.1).
                    if (dist <= 1)
                    {
                        Vector vect = target - pos;
                        double ratio = 1.1 / dist;
                        vect *= ratio;

                        target = pos + vect;
                    }
                    this.Data.Target = target;

                    this.Data.Near = CAMERA_NEAR_DEFAULT;
                    this.Data.Far = CAMERA_FAR_DEFAULT;
                }
            }
        }

        /// <summary>
        /// Refuses deletion with a warning while the scene layout still references this camera.
        /// Otherwise the base decides.
        /// </summary>
        public override bool DeleteValidation()
        {
            if (IsUsed)
            {
                CReports.ReportInfo("The view is still being used by the scene view configuration and cannot be removed.",
                                    MessageBoxButtons.OK,
                                    MessageBoxIcon.Warning);
                return false;
            }
            else
            {
                return base.DeleteValidation();
            }
        }

        /// <summary>
        /// Builds a fresh Views folder wrapper around the owning Scene on every read. The cast
        /// requires the camera's Owner to be a Scene.
        /// </summary>
        public override IMember ParentData
        {
            get
            {
                VDCSceneFolderL1 parent = new VDCSceneFolderL1((Scene)Data.Owner, VDCSceneFolderL1Type.Views);
                return parent;
            }
        }

        /// <summary>
        /// Reading this property has a side effect: it may apply pending edits in the first open
        /// SceneLayout editor before the layout tree is searched.
        /// </summary>
        private bool IsUsed
        {
            get
            {
                Scene scene = (Scene)Data.Owner;

                // Make sure the panel has resize the controls if modified.
                // First Apply Changes if we have the scene Layout editor opened.
                EditorWindow[] editors = EditorWindowsServiceProvider.Instance.EditorWindows.GetEditorsByID("SceneLayout");
                if (editors.Length > 0)
                {
                    editors[0].ApplyChanges();
                }

                return IsCameraUsedInPanel(scene.Config.Layout, this.Data.ID);
            }
        }

        /// <summary>
        /// Walks the layout tree. A Container searches Panel1 and then Panel2, and Panel2 is
        /// skipped once Panel1 matches. A Control is matched by text against its property bag. A
        /// null or other component gives false. The closing tag in the search text stops "C1" from
        /// matching a bag that holds "&lt;CameraID&gt;C10&lt;/CameraID&gt;".
        /// </summary>
        public static bool IsCameraUsedInPanel(ELDENIA.Arena3D.Design.Panel panel, string cameraID)
        {
            if (panel.Component != null)
            {
                if (panel.Component is ELDENIA.Arena3D.Design.Container)
                {
                    // Test the 2 panels
                    bool found = IsCameraUsedInPanel(((ELDENIA.Arena3D.Design.Container)panel.Component).Panel1, cameraID);
                    if (!found)
                    {
                        found = IsCameraUsedInPanel(((ELDENIA.Arena3D.Design.Container)panel.Component).Panel2, cameraID);
                    }
                    return found;
                }
                else if (panel.Component is ELDENIA.Arena3D.Design.Control)
                {
                    // Check the propertybag, it should contains the camera reference if used
                    return ((ELDENIA.Arena3D.Design.Control)panel.Component).PropertyBag.Contains(string.Format("<CameraID>{0}</CameraID>", cameraID));
                }
            }
            return false;
        }

        /// <summary>
        /// The unique name and history path are computed before the action, using the camera count
        /// from before the add. The undo delegate finds the new camera's editor context through
        /// that path. newObjectID is assigned only inside the do delegate, so null is returned
        /// unless that delegate has run and succeeded.
        /// </summary>
        public static string ActionAdd(IActionHistoryContext historyContext, BCSceneRoot bcScene, string name, CameraPositionInfo cameraPosition)
        {
            Scene scene = bcScene.Data;
            string newName = PGWCamera.GetUniqueName(scene, name, 0);
            string newObjectID = null;
            
           int count = scene.Cameras.Count;
            ActionHistoryPath path = PGWCamera.GetRootPath(count);
            
            

            historyContext.History.DoAction(
                delegate(ActionState s)
                {
                    // With no view info, nothing is added and the do delegate reports failure.
                    if (cameraPosition != null)
                    {
                        Camera cam = scene.Cameras.Add(newName, cameraPosition.Type);
                        cam.Position = cameraPosition.Position.Clone();
                        cam.Target = cameraPosition.Target.Clone();
                        cam.Width = cameraPosition.Width;

                        bool createOSM = true;
                        // If the manager does not return a BCCamera, the camera stays in the scene
                        // data but the delegate reports failure and no ID is recorded.
                        BCCamera bcObject = bcScene.AddToSceneObjectManager(cam, createOSM) as BCCamera;
                        if (bcObject != null)
                        {
                            bcObject.UpdateIndex(cameraPosition.Index);
                            // Only perspective cameras get the node rebuild and split-view
                            // activation done by UpdateRotation.
                            if (cameraPosition.Type == CameraType.Perspective)
                            {
                                bcObject.UpdateRotation();
                            }

                            DataAccess_ObjectModified dao = new DataAccess_ObjectModified(bcObject, ModificationType.Save);
                            CStateServiceProvider.Instance.SetState(dao);

                            newObjectID = cam.ID;
                            return true;
                        }
                    }
                    return false;
                },
                delegate(ActionState s)
                {
                    // Any exception, or a missing context at the path, makes the undo report
                    // failure.
                    try
                    {
                        PGWCamera obj = (PGWCamera)historyContext.GetContextByRootPath(path);             
                        if (obj != null)
                        {
                            Camera cam = obj.Data;
                           
                            BCCamera bcObject;

                            // A throwaway wrapper of the matching kind is built only to carry the
                            // Deleted status in the delete notification. The registered object is
                            // removed from the manager by ID afterwards.
                            if (cam.Type == CameraType.Ortho)
                            {
                                bcObject = new BCCameraOrtho(cam);
                            }
                            else
                            {
                                bcObject = new BCCamera(cam);
                            }
                            
                            cam.Remove();

                            bcObject.Status = BusinessClassStatus.Deleted;
                            bcScene.RemoveFromSceneObjectManager(bcObject.ID);

                            DataAccess_ObjectModified dao = new DataAccess_ObjectModified(
                                                                    bcObject,
                                                                    ModificationType.Delete);
                            CStateServiceProvider.Instance.SetState(dao);
                            return true;
                        }
          
                    }
                    catch { }
                    return false; 
                }
            );

            return newObjectID;
        }

        /// <summary>
        /// Works only in Normal status. Every field the undo restores is captured once here, before
        /// the action, with vectors cloned so the snapshot does not follow later edits through
        /// shared instances.
        /// </summary>
        public override bool ActionRemove()
        {
            if (this.Status == BusinessClassStatus.Normal)
            {
                Camera cam = this.Data;
                Scene scene = (Scene)cam.Owner;
                string oldName = cam.Name;
                Vector oldPosition = cam.Position.Clone();
                Vector oldRotation = cam.Rotation.Clone();
                bool oldLocked = cam.IsLocked;
                double oldFar = cam.Far;
                double oldFOV = cam.FOV;
                double oldNear = cam.Near;
                Vector oldTarget = cam.Target.Clone();
                CameraType oldType = cam.Type;
                double oldWidth = cam.Width;

                ActionHistoryPath path = PGWObject.GetRootPath();

                bool success = History.DoAction(
                    delegate(ActionState s)
                    {
                        try
                        {
                            // The camera is resolved through the history path rather than this
                            // instance, so a redo acts on whatever camera the path currently
                            // resolves to.
                            PGWCamera obj = (PGWCamera)GetContextByRootPath(path);
                            if (obj != null)
                            {
                                Camera currentCam = obj.Data;
                                // Removal from the manager happens before the data is removed. The
                                // new wrapper exists only to carry the Deleted status in the
                                // notification.
                                RemoveFromSceneObjectManager(currentCam);

                                BCCamera bcObject;

                                if (currentCam.Type == CameraType.Ortho)
                                {
                                    bcObject = new BCCameraOrtho(currentCam);
                                }
                                else
                                {
                                    bcObject = new BCCamera(currentCam);
                                }
                                currentCam.Remove();

                                bcObject.Status = BusinessClassStatus.Deleted;

                                DataAccess_ObjectModified dao = new DataAccess_ObjectModified(
                                                                        bcObject,
                                                                        ModificationType.Delete);
                                CStateServiceProvider.Instance.SetState(dao);
                                return true;
                            }
                            
                        }
                        catch { }
                        return false;
                    },
                    delegate(ActionState s)
                    {
                        // Add appends the camera to the collection, so it is moved back to the
                        // index parsed from the path. An index outside the current bounds leaves
                        // it at the end.
                        Camera newCam = scene.Cameras.Add(oldName, oldType);

                        // Move the new camera back to its original index.
                        int toIndex = (int)PGWEditorBase.ParseCollectionIndexFromPath(path);
                        if (0 <= toIndex && toIndex < scene.Cameras.Count)
                        {
                            scene.Cameras.Move(toIndex, newCam);
                        }

                        // Every captured field is restored, including rotation and lock state,
                        // before the camera is registered and a Save is published.
                        newCam.Position = oldPosition.Clone();
                        newCam.Rotation = oldRotation.Clone();
                        newCam.IsLocked = oldLocked;
                        newCam.Far = oldFar;
                        newCam.FOV = oldFOV;
                        newCam.Near = oldNear;
                        newCam.Target = oldTarget.Clone();
                        newCam.Width = oldWidth;
                        BCSceneObjectBase newBC = AddToSceneObjectManager(newCam, true);
                        DataAccess_ObjectModified dao = new DataAccess_ObjectModified(newBC, ModificationType.Save);
                        CStateServiceProvider.Instance.SetState(dao);
                        return true;
                    }
                );

                return success;
            }

            return false;
        }

        /// <summary>
        /// Works only in Normal status, and captures the old values the undo writes back. Both
        /// delegates return false when the path has no context, when the object manager is null, or
        /// when an exception occurs.
        /// </summary>
        public bool ActionUpdateCamera(CameraPositionInfo cameraPosition)
        {
            if (this.Status == BusinessClassStatus.Normal)
            {
                Camera cam = this.Data;
                Scene scene = (Scene)cam.Owner;

                Vector oldPosition = cam.Position.Clone();
                Vector oldTarget = cam.Target.Clone();
                CameraType oldType = cam.Type;
                double oldWidth = cam.Width;
                Vector oldRotation = cam.Rotation.Clone();
                double oldFar = cam.Far;
                double oldFOV = cam.FOV;
                double oldNear = cam.Near;

                ActionHistoryPath path = PGWObject.GetRootPath();

                bool success = History.DoAction(
                 delegate(ActionState s)
                 {
                     try
                     {
                         PGWCamera obj = (PGWCamera)GetContextByRootPath(path);
                         if (obj != null && m_sceneObjectManager!=null)
                         {
                             Camera currentCamera = obj.Data;
                             bool forceToCreateBCObject = false;
                             // A type change removes the old manager object and resets far, FOV,
                             // near and rotation to defaults. A new wrapper of the new kind is
                             // then created through Add_OM_VRL_Object. Without a type change, this
                             // instance is reused.
                             if (currentCamera.Type != cameraPosition.Type)
                             {
                                 m_sceneObjectManager.RemoveObject(currentCamera.ID);
                                 currentCamera.Type = cameraPosition.Type;
                                 currentCamera.Far = CAMERA_FAR_DEFAULT;
                                 currentCamera.FOV = CAMERA_FOV_DEFAULT;
                                 currentCamera.Near = CAMERA_NEAR_DEFAULT;
                                 currentCamera.Rotation = Vector.Empty;
                                 forceToCreateBCObject = true;
                             }

                             BCCamera bcCamera = null;
                             if (forceToCreateBCObject)
                             {
                                 // #6737 - force to create the OSM VRL object
                                 bcCamera = m_sceneObjectManager.Add_OM_VRL_Object(currentCamera) as BCCamera;
                             }
                             else
                             {
                                 bcCamera = this;
                             }
                            
                             // Position, target and width are written after the wrapper is chosen,
                             // so a newly created object already exists when they change.
                             currentCamera.Position = cameraPosition.Position.Clone();
                             currentCamera.Target = cameraPosition.Target.Clone();
                             currentCamera.Width = cameraPosition.Width;

                             // The refresh is always published as a "Position" change, whichever
                             // fields actually differ.
                             DataAccess_ObjectModified dao = new DataAccess_ObjectModified(bcCamera, ModificationType.RefreshProperty);
                             dao.ChangedProperty = "Position";
                             CStateServiceProvider.Instance.SetState(dao);
                             return true;
                         }

                     }
                     catch { }
                       return false;
                 },
                 delegate(ActionState s)
                 {
                     try
                     {
                         PGWCamera obj = (PGWCamera)GetContextByRootPath(path);
                         if (obj != null && m_sceneObjectManager!=null)
                         {
                             Camera currentCamera = obj.Data;
                             bool forceToCreateBCObject = false;
                             // Mirrors the do step with the captured old type, clip values, FOV
                             // and rotation. Here position, target and width are restored before
                             // the wrapper is chosen.
                             if (currentCamera.Type != oldType)
                             {
                                 m_sceneObjectManager.RemoveObject(currentCamera.ID);
                                 currentCamera.Type = oldType;
                                 currentCamera.Far = oldFar;
                                 currentCamera.FOV = oldFOV;
                                 currentCamera.Near = oldNear;
                                 currentCamera.Rotation = oldRotation.Clone();
                                 forceToCreateBCObject = true;
                             }

                             currentCamera.Position = oldPosition.Clone();
                             currentCamera.Target = oldTarget.Clone();
                             currentCamera.Width = oldWidth;

                             BCCamera bcCamera = null;
                             if (forceToCreateBCObject)
                             {
                                 // #6737 - force to create the OSM VRL object
                                 bcCamera = m_sceneObjectManager.Add_OM_VRL_Object(currentCamera) as BCCamera;
                             }
                             else
                             {
                                 bcCamera = this;
                             }
                             
                             DataAccess_ObjectModified dao = new DataAccess_ObjectModified(bcCamera, ModificationType.RefreshProperty);
                             dao.ChangedProperty = "Position";
                             CStateServiceProvider.Instance.SetState(dao);
                             return true;
                         }
                     }
                     catch { }
                     return false;
                 }
                );

                return success;
            }

            return false;
        }
        #endregion
    }
}
