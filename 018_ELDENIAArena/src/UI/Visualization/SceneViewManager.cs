/*
 * Coordinates the 3D scene window's cameras and view layout: single perspective, single ortho, a
 * two-viewport split, and a multiview built from the scene's layout tree. Scene cameras (Camera)
 * hold the saved settings, and wrapper objects looked up by camera ID in the SceneObjectManager
 * push those settings to the engine. The engine viewport a camera uses is chosen from DisplayType:
 * in split mode the ortho camera sits in viewport 0 and the perspective camera in viewport 1,
 * otherwise viewport 0 is used. Mode changes first read the live camera positions back from the
 * engine and save them, then switch DisplayType, then reapply cameras. The display type, active
 * camera and view-synchronization flag are shared with the rest of the UI through
 * CStateServiceProvider.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using System.Xml;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;
using ELDENIA.Arena;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.UI.Visualization.States;
using ELDENIA.DataStore.Engine;
using EngineLibrary;
using ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// Holds the active perspective and ortho cameras and the current display type. The camera
    /// fields stay null until InitActiveCameras or ResetActiveCamera assigns them, and most camera
    /// properties dereference them, so InitActiveCameras has to run before any view switching.
    /// </summary>
    public class SceneViewManager
    {
        /// <summary>
        /// Receives every engine command batch sent from here: split mode, camera queries,
        /// synchronization, frame rate and info overlay.
        /// </summary>
        private EngineLibraryControl m_engineControl = null;
        /// <summary>
        /// Maps object IDs to the wrapper objects (BCCamera, BCCameraOrtho) that drive engine
        /// cameras; lookups here fail for cameras that were never registered.
        /// </summary>
        private SceneObjectManager m_sceneObjectManager = null;
        /// <summary>
        /// Source of the active ortho and perspective cameras, the full camera list and the layout
        /// configuration read by the multiview code.
        /// </summary>
        private Scene m_omScene;

        // Types: single non ortho, single ortho, split view, etc.
        private SceneWindowDisplayType m_displayType;

        // Active non ortho camera.
        private Camera m_activeCamera;
        // Active ortho camera.
        private Camera m_activeOrthoCamera;

        // We need the last used splitter width 
        // when user want to change single camera to splitted one.
        private int m_splitterPercentage = 60;

        /// <summary>
        /// One viewport of the multiview layout: a rectangle given as fractions (0 to 1) of the
        /// engine window, the engine viewport index and the camera wrapper shown in it.
        /// </summary>
        private struct MultiView
        {
            public double top;
            public double left;
            public double bottom;
            public double right;
            /// <summary>
            /// Equals the item's position in m_multiViewLayout, so it matches the order of the
            /// rectangles sent in SetMultiView.
            /// </summary>
            public int index;
            public BCCamera camera;
        }
        /// <summary>
        /// Rebuilt from scratch by BuildMultiViewStructure on each SetMultiView call.
        /// </summary>
        private List<MultiView> m_multiViewLayout;


        public SceneViewManager(
            EngineLibraryControl engineControl, 
            Scene scene, 
            SceneObjectManager sceneObjectManager)
        {
            // The camera fields are left unset here; InitActiveCameras fills them once the scene
            // is ready.
            m_engineControl = engineControl;
            m_omScene = scene;
            m_sceneObjectManager = sceneObjectManager;

            // Goes through the property so the display type is also published to the state service
            // when it changes.
            DisplayType = SceneWindowDisplayType.SinglePerspective;
            m_multiViewLayout = new List<MultiView>();
        }

        /// <summary>
        /// Saving must come before the display type changes, because AutoSaveActiveCamera and
        /// GetCurrentCameraPosition choose which engine viewport to read from DisplayType. In
        /// single perspective the camera is in viewport 0; after switching to Split it would be
        /// read from viewport 1.
        /// </summary>
        public void ChangeSplitModeMenuHandler()
        {
            AutoSaveActiveCamera();
            DisplayType = SceneWindowDisplayType.Split;
            SetSplitView();
        }

        public SceneWindowDisplayType DisplayType
        {
            get
            {
                return m_displayType;
            }
            set
            {
                // Publishes only when the value really changes, so repeated assignments of the
                // same mode send no new state notification.
                if (m_displayType != value)
                {
                    m_displayType = value;                    
                    CStateServiceProvider.Instance.SetState(new Visualization_DisplayType(value));
                }
            }
        }

        /// <summary>
        /// Only acts in single perspective mode. It overwrites the active perspective camera's data
        /// with fixed home values and sends it to engine viewport 0 as a free perspective camera;
        /// in other modes the call does nothing.
        /// </summary>
        public void SetHomeViewForPerspectiveCamera()
        {
            if (DisplayType == SceneWindowDisplayType.SinglePerspective)
            {
                BCCamera activeCamera = ActiveCameraCC;
                activeCamera.Data.Position = new ELDENIA.Arena3D.Design.Vector(-30, -30, 30);
                activeCamera.Data.Target = new ELDENIA.Arena3D.Design.Vector(0, 0, 0);
                activeCamera.Data.Width = 0;
                activeCamera.Data.Type = CameraType.Perspective;
                activeCamera.Data.Near = 1;
                activeCamera.Data.Far = 99999;
                activeCamera.Data.FOV = 72.0f;

                activeCamera.SetCamera(m_omScene.ActivePerspectiveCamera, CAMERA_TYPE.FREE_PERSPECTIVE_CAMERA, 0);
            }
        }

        /// <FUNCTION_CASE>
        /// Single/Split => from Maya Camera do Home Camera and Lock Select
        /// Home Camera show view aka Split-View.
        /// </FUNCTION_CASE>
        public void BackToLastDisplayType()
        {
            // Reapplies the stored mode without changing DisplayType. Split rebuilds the split
            // view at the saved splitter percentage; both single modes go through SetSingleView.
            if (DisplayType == SceneWindowDisplayType.Split)
            {
                SetSplitView();
            }
            else
            {
                SetSingleView();
            }
        }

        /// <summary>
        /// Walkthrough on: the single perspective view moves its camera as a first-person
        /// (walkthrough) camera from where it is; BackToMayaMode turns it back.
        /// </summary>
        public void SetWalkthroughMode()
        {
            // The live camera position is read from the engine first and then reapplied with the
            // first-person camera type, so the view continues from where the user left it. If the
            // engine read fails the camera is left unchanged.
            if (DisplayType == SceneWindowDisplayType.SinglePerspective)
            {
                CameraPositionInfo cam = GetCurrentCameraPosition(CameraType.Perspective);
                if (cam != null)
                {
                    ActiveCameraCC.SetPositionAndTarget(
                        CAMERA_TYPE.CAMERA_TYPE_FIRSTPERSON, cam.Position, cam.Target, cam.Index);
                }
            }
        }

        /// <summary>
        /// We would return to Maya Mode after turn OFF 'Lock Select' button
        /// without save last Maaya mode.
        /// <Fast solution for setting movement lock>
        /// </summary>
        /// <FUNCTION_CASE>
        /// Switch off: Home Camera => Maya Camera
        /// Side camera not affected.
        /// </FUNCTION_CASE>
        public void BackToMayaMode()
        {
            // Same read-then-reapply pattern as SetWalkthroughMode, switching back to the free
            // perspective camera type and turning transparency off. It only acts in single
            // perspective mode and when the engine returns a position.
            if (DisplayType == SceneWindowDisplayType.SinglePerspective)
            {
                CameraPositionInfo cam = GetCurrentCameraPosition(CameraType.Perspective);
                if (cam != null)
                {
                    ActiveCameraCC.SetPositionAndTarget(
                        CAMERA_TYPE.FREE_PERSPECTIVE_CAMERA, cam.Position, cam.Target, cam.Index);
                    ActiveCameraCC.SetTransparency(false);
                }
            }
        }

        /// <summary>
        /// Set Maya Camera prm true
        /// </summary>
        public void DisableMayaCameraMovement()
        {
            // Reapplies the current engine position with PERSPECTIVE_CAMERA instead of
            // FREE_PERSPECTIVE_CAMERA, keeping the view where it is while changing the camera
            // type.
            if (DisplayType == SceneWindowDisplayType.SinglePerspective)
            {
                CameraPositionInfo cam = GetCurrentCameraPosition(CameraType.Perspective);
                if (cam != null)
                {
                    ActiveCameraCC.SetPositionAndTarget(
                        CAMERA_TYPE.PERSPECTIVE_CAMERA, cam.Position, cam.Target, cam.Index);
                }
            }
        }

        /// <summary>
        /// This function take state of 'Lock Select' button, after that
        /// calls <c>SetViewSynhronization</c> function.
        /// Using to:
        ///  - turn on 'Lock Select'
        /// </summary>
        /// <FUNCTION_CASE>FUNCTION_CASE_075_1526_Side-by-Side_Camera_Views_Sync</FUNCTION_CASE>
        public void SetViewSynhronization()
        {
            // Reads the stored synchronization flag and applies it again; the success result of
            // the private overload is ignored here.
            Visualization_ViewSynchronization synhState = (Visualization_ViewSynchronization)
                CStateServiceProvider.Instance.GetState(typeof(Visualization_ViewSynchronization));
            SetViewSynhronization(synhState.Value);
        }

        /// <summary>
        /// [private]Gets position of current Home Camera and set prm to synhronizer,
        /// after that run synhronizer.
        /// Using directly to:
        ///  - turn off 'Lock Select'
        /// </summary>
        /// <FUNCTION_CASE>FUNCTION_CASE_075_1526_Side-by-Side_Camera_Views_Sync</FUNCTION_CASE>
        /// <param name="state">Stete of 'Lock Select' button</param>
        /// <returns>True - Succses, False - Failed - Invalid position of camera</returns>
        private bool SetViewSynhronization(bool state)
        {
            // In Split mode this reads viewport 1, because GetCurrentCameraPosition picks index 1
            // for perspective when DisplayType is Split.
            CameraPositionInfo mayaCameraPosition = GetCurrentCameraPosition(CameraType.Perspective);

            if (mayaCameraPosition != null)
            {
                // The perspective camera is reapplied at its current engine position before
                // synchronization is toggled. If the position cannot be read, synchronization is
                // not touched and false is returned.
                ActiveCameraCC.SetPositionAndTarget(
                    CAMERA_TYPE.FREE_PERSPECTIVE_CAMERA,
                    mayaCameraPosition.Position, mayaCameraPosition.Target, mayaCameraPosition.Index);
                m_engineControl.SynchronizeCameras(state);
                return true;
            }
            return false;
        }

        /// <summary>
        /// This need for True/False on 'Lock Select' button.
        /// Take key value of 'Lock Select' button, next:
        ///     - Turn of/off synhronizer
        ///     - Save key value
        /// </summary>
        /// <FUNCTION_CASE>FUNCTION_CASE_075_1526_Side-by-Side_Camera_Views_Sync</FUNCTION_CASE>
        public void SwitchViewSynhronization()
        {
            CStateServiceProvider cssp = CStateServiceProvider.Instance;
            Visualization_ViewSynchronization state = (Visualization_ViewSynchronization)
                cssp.GetState(typeof(Visualization_ViewSynchronization));

            // The toggled value is stored only when it was actually applied. If the engine
            // position read fails, the stored flag keeps its old value and stays in step with the
            // engine.
            Visualization_ViewSynchronization newState = new Visualization_ViewSynchronization(!state.Value);
            if (SetViewSynhronization(newState.Value))
            {
                cssp.SetState(newState);
            }
        }

        /// <summary>
        /// The last splitter position, default 60, used by the parameterless SetSplitView and sent
        /// to the engine as the split percentage.
        /// </summary>
        public int SplitterPercentage
        {
            get
            {
                return m_splitterPercentage;
            }
            set
            {
                m_splitterPercentage = value;
            }
        }

        /// <summary>
        /// Ortho type view are SPLIT VIEW and SINGLE ORTHO.
        /// </summary>
        public bool IsOrthoVisible()
        {
            // Split mode counts as ortho-visible because its viewport 0 always shows the ortho
            // camera.
            if (DisplayType == SceneWindowDisplayType.Split ||
                DisplayType == SceneWindowDisplayType.SingleOrtho)
            {
                return true;
            }
            return false;
        }

        #region Camera properties
        /// <summary>
        /// BClass of Perspective Camera
        /// </summary>
        public BCCamera ActiveCameraCC
        {
            get
            {
                // A disposed active camera is replaced by the scene's current active perspective
                // camera before the lookup, so the wrapper is found by a live camera ID.
                if (m_activeCamera.IsDisposed)
                {
                    m_activeCamera = m_omScene.ActivePerspectiveCamera;
                }
                // Looks up the wrapper by the camera's ID. The result can be null when no wrapper
                // is registered for that ID.
                return GetBClass(ActiveCameraOM.ID);
            }
            set
            {
                // A null assignment is ignored; otherwise the wrapper's camera data goes through
                // the ActiveCameraOM setter.
                if (value != null)
                {
                    ActiveCameraOM = value.Data;
                }
            }
        }

        public string ActiveCameraID
        {
            get
            {
                return ActiveCameraOM.ID;
            }
            set
            {
                // The ID is looked up in the whole scene tree; IDs that resolve to anything other
                // than a Camera are ignored.
                Object obj = ((ELDENIA.DataStore.Engine.IRootMember)m_omScene.Root).GetObjectByID(value);
                if (obj is Camera)
                {
                    ActiveCameraOM = (Camera)obj;
                }
            }
        }

        public Camera ActiveCameraOM
        {
            get
            {
                return m_activeCamera;
            }
            set
            {
                // A different perspective camera does not replace the active one. Its position,
                // target, clip planes and FOV are copied into the active camera, so m_activeCamera
                // keeps its identity. Ortho cameras, null, and the active camera itself skip the
                // copy but still go through the notification and refresh below.
                if (value != null && 
                    value.Type == CameraType.Perspective && 
                    value.ID != m_activeCamera.ID)
                {
                    // Vectors are cloned so that later edits to the active camera do not change
                    // the source camera.
                    m_activeCamera.Position = value.Position.Clone();
                    m_activeCamera.Target = value.Target.Clone();
                    m_activeCamera.Near = value.Near;
                    m_activeCamera.Far = value.Far;
                    m_activeCamera.FOV = value.FOV;
                }

                // Any mode except Split is forced back to single perspective. In Split the
                // perspective camera already has its own viewport.
                if (DisplayType != SceneWindowDisplayType.Split)
                {
                    DisplayType = SceneWindowDisplayType.SinglePerspective;
                }

                // Notify observers
                CStateServiceProvider cssp = CStateServiceProvider.Instance;
                // Notifications are sent even when nothing was copied, so observers are told again
                // about the current camera.
                cssp.SetState(new Visualization_ActiveCamera(m_activeCamera));

                // Use new camera materialization
                if (ActiveCameraCC != null)
                {
                    // Picks the engine viewport from DisplayType: 1 in Split, 0 otherwise.
                    SetCamera(m_activeCamera);
                }
            }
        }

        public void SetActiveCameraMenuHandler(Camera cam)
        {
            // The outgoing camera's live position is saved before anything changes, so switching
            // cameras does not lose the current view.
            AutoSaveActiveCamera();

            if (cam.Type == CameraType.Ortho)
            {
                OrthoCameraOM = cam;
            }
            else
            {
                // Choosing a perspective camera from the menu leaves split mode. The engine split
                // is turned off and the display returns to single perspective before the camera is
                // applied.
                if (DisplayType == SceneWindowDisplayType.Split)
                {
                    DisplayType = SceneWindowDisplayType.SinglePerspective;
                    SetCameraSplitMode(false, false, 0);
                }
                ActiveCameraOM = cam;
            }
        }

        public void ViewAllScene()
        {
            m_sceneObjectManager.Scene.ZoomAll();
        }

        public void ResetActiveCamera(CameraType cameraType)
        {
            // Saves the live view first, then points the matching field back at the scene's active
            // camera of that type.
            AutoSaveActiveCamera();

            if (cameraType == CameraType.Ortho)
            {
                m_activeOrthoCamera = m_omScene.ActiveOrthoCamera;
            }
            else
            {
                m_activeCamera = m_omScene.ActivePerspectiveCamera;
            }
        }

        /// <summary>
        /// Get current position data from engine.
        /// </summary>
        public CameraPositionInfo GetCurrentCameraPosition(CameraType type)
        {
            // Engine viewport to query: ortho is always viewport 0; perspective is viewport 1 in
            // Split and 0 otherwise. This matches the layout applied in SetSplitView.
            int index;
            if (type == CameraType.Ortho)
            {
                index = 0;
            }
            else if (DisplayType == SceneWindowDisplayType.Split && 
                type == CameraType.Perspective)
                {
                    index = 1;
                }
            else
            {
                index = 0;
            }

            ELDENIA.Arena3D.Design.Vector[] temp = null;

            try
            {
                EngineLibrary.CCommandBatch batch = new CCommandBatch();

                EngineLibrary.CCommandGetCameraParameters cameraCommand = new CCommandGetCameraParameters();
                cameraCommand.cameraIndex = index;
                batch.AddCommandToList(cameraCommand);

                List<CCommandResult> results = m_engineControl.RunCommandBatch(batch);

                // One camera-parameter command was sent, so a single two-vector result is
                // expected. Anything else is turned into an exception so that it goes through the
                // same error report as engine failures.
                if (results.Count > 0 &&
                    (results[0] as CCommandResultTwoVectors) != null)
                {
                    CCommandResultTwoVectors item = (CCommandResultTwoVectors)results[0];
                    temp = new ELDENIA.Arena3D.Design.Vector[2];
                    temp[0] = item.Vect1;
                    temp[1] = item.Vect2;
                }
                else
                {
                    throw new Exception("EngineLibrary.CCommandGetCameraParameters " +
                        "command returned empty value.");
                }
            }
            catch (Exception e)
            {
                // Errors are reported rather than rethrown; temp stays null and the method returns
                // null, which callers check before using a position.
                CReports.ReportError(e);
            }

            if (temp != null)
            {
                CameraPositionInfo newCameraPosition = new CameraPositionInfo();
                newCameraPosition.Index = index;
                newCameraPosition.Type = type;

                // Perspective results are the position and target. Ortho results encode
                // differently: position is Vect1, the target is Vect1 with its Z taken from Vect2,
                // and the view width is Vect2.X. For example, Vect1 (10,20,800) and Vect2 (80,0,0)
                // give position (10,20,800), target (10,20,0) and width 80.
                if (type == CameraType.Perspective)
                {
                    newCameraPosition.Position = temp[0].Clone();
                    newCameraPosition.Target = temp[1].Clone();
                }
                else
                {
                    newCameraPosition.Position = temp[0].Clone();
                    newCameraPosition.Target = temp[0].Clone();
                    newCameraPosition.Target.Z = temp[1].Z;
                    newCameraPosition.Width = temp[1].X;
                }

                return newCameraPosition;
            }
            return null;
        }

        public void AutoSaveActiveCamera()
        {
            // In Split both cameras are visible, so both are saved; in a single mode only the
            // shown camera is saved.
            if (DisplayType == SceneWindowDisplayType.Split)
            {
                AutoSaveCameraInSplitView();
                return;
            }
            AutoSaveCameraInSingle();
        }

        private void AutoSaveCameraInSingle()
        {
            if (DisplayType == SceneWindowDisplayType.SingleOrtho)
            {
                // Writes the engine-read ortho view into the scene's active ortho camera; the read
                // uses viewport 0.
                OrthoCamera.SaveCurentCameraSettings(
                    m_omScene.ActiveOrthoCamera,
                    GetCurrentCameraPosition(CameraType.Ortho));
            }
            else
            {
                ActiveCameraCC.SaveCurentCameraSettings(
                    m_omScene.ActivePerspectiveCamera,
                    GetCurrentCameraPosition(CameraType.Perspective));
            }
        }

        private void AutoSaveCameraInSplitView()
        {
            // Ortho is read from viewport 0 and perspective from viewport 1, because DisplayType
            // is still Split at this point.
            OrthoCamera.SaveCurentCameraSettings(
                m_omScene.ActiveOrthoCamera,
                GetCurrentCameraPosition(CameraType.Ortho));
            ActiveCameraCC.SaveCurentCameraSettings(
                m_omScene.ActivePerspectiveCamera,
                GetCurrentCameraPosition(CameraType.Perspective));
        }

        public BCCameraOrtho OrthoCamera
        {
            get
            {
                // Same recovery as ActiveCameraCC: a disposed ortho camera is replaced by the
                // scene's active ortho camera.
                if (m_activeOrthoCamera.IsDisposed)
                {
                    m_activeOrthoCamera = m_omScene.ActiveOrthoCamera;
                }

                // Returns null when no wrapper is registered for the ortho camera, so callers that
                // dereference it need a registered ortho camera.
                if (m_sceneObjectManager.Contains(m_activeOrthoCamera.ID))
                {
                    return (BCCameraOrtho)(m_sceneObjectManager.GetBClass(m_activeOrthoCamera.ID));
                }
                return null;
            }
        }

        public Camera OrthoCameraOM
        {
            get
            {
                return m_activeOrthoCamera;
            }
            set
            {
                // Mirrors the ActiveCameraOM setter for ortho cameras. Settings from a different
                // ortho camera are copied into the active ortho camera, with Width used instead of
                // FOV.
                if (value != null && 
                    value.Type == CameraType.Ortho && 
                    value.ID != m_activeOrthoCamera.ID)
                {
                    m_activeOrthoCamera.Position = value.Position.Clone();
                    m_activeOrthoCamera.Target = value.Target.Clone();
                    m_activeOrthoCamera.Near = value.Near;
                    m_activeOrthoCamera.Far = value.Far;
                    m_activeOrthoCamera.Width = value.Width;
                }

                // Notify observers
                CStateServiceProvider cssp = CStateServiceProvider.Instance;
                cssp.SetState(new Visualization_ActiveCamera(m_activeOrthoCamera));

                // Use new camera materialization
                if (OrthoCamera != null)
                {
                    OrthoCamera.SetCamera(m_activeOrthoCamera, CAMERA_TYPE.FREE_ORTHO_CAMERA, 0);
                    
                    if (DisplayType != SceneWindowDisplayType.Split)
                    {
                        DisplayType = SceneWindowDisplayType.SingleOrtho;
                    }
                }
            }
        }

        public void InitActiveCameras()
        {
            // When the scene has no active ortho camera one is added. It gets default settings if
            // the scene has no cameras, otherwise the settings of the first ortho camera in the
            // list. If no ortho camera is found, the new one keeps whatever settings it was
            // created with.
            if (m_omScene.ActiveOrthoCamera == null)
            {
                m_omScene.AddActiveOrthoCamera();

                if (m_omScene.Cameras.Count == 0)
                {
                    m_omScene.ActiveOrthoCamera.Position = new ELDENIA.Arena3D.Design.Vector(0, 0, 800);
                    m_omScene.ActiveOrthoCamera.Target = new ELDENIA.Arena3D.Design.Vector(0, 0, 0);
                    m_omScene.ActiveOrthoCamera.Width = 80;
                    m_omScene.ActiveOrthoCamera.Type = CameraType.Ortho;
                    m_omScene.ActiveOrthoCamera.Near = 1;
                    m_omScene.ActiveOrthoCamera.Far = 99999;
                }
                else
                {
                    foreach (Camera camera in m_omScene.Cameras)
                    {
                        if (camera.Type == CameraType.Ortho)
                        {
                            m_omScene.ActiveOrthoCamera.Position = camera.Position.Clone();
                            m_omScene.ActiveOrthoCamera.Target = camera.Target.Clone();
                            m_omScene.ActiveOrthoCamera.Width = camera.Width;
                            m_omScene.ActiveOrthoCamera.Type = camera.Type;
                            m_omScene.ActiveOrthoCamera.Near = camera.Near;
                            m_omScene.ActiveOrthoCamera.Far = camera.Far;

                            m_activeOrthoCamera = camera;
                            break;
                        }
                    }
                }
            }

            // Same procedure for the perspective camera, copying FOV rather than Width. The
            // defaults match SetHomeViewForPerspectiveCamera apart from FOV, which is not set
            // here.
            if (m_omScene.ActivePerspectiveCamera == null)
            {
                m_omScene.AddActivePerspectiveCamera();

                if (m_omScene.Cameras.Count == 0)
                {
                    m_omScene.ActivePerspectiveCamera.Position = new ELDENIA.Arena3D.Design.Vector(-30, -30, 30);
                    m_omScene.ActivePerspectiveCamera.Target = new ELDENIA.Arena3D.Design.Vector(0, 0, 0);
                    m_omScene.ActivePerspectiveCamera.Width = 0;
                    m_omScene.ActivePerspectiveCamera.Type = CameraType.Perspective;
                    m_omScene.ActivePerspectiveCamera.Near = 1;
                    m_omScene.ActivePerspectiveCamera.Far = 99999;
                }
                else
                {
                    foreach (Camera camera in m_omScene.Cameras)
                    {
                        if (camera.Type == CameraType.Perspective)
                        {
                            m_omScene.ActivePerspectiveCamera.Position = camera.Position.Clone();
                            m_omScene.ActivePerspectiveCamera.Target = camera.Target.Clone();
                            m_omScene.ActivePerspectiveCamera.FOV = camera.FOV;
                            m_omScene.ActivePerspectiveCamera.Type = camera.Type;
                            m_omScene.ActivePerspectiveCamera.Near = camera.Near;
                            m_omScene.ActivePerspectiveCamera.Far = camera.Far;

                            m_activeCamera = camera;
                            break;
                        }
                    }
                }
            }

            // Whatever the branches above did, both fields end up pointing at the scene's active
            // cameras, the objects the rest of this class saves into and reapplies.
            m_activeOrthoCamera = m_omScene.ActiveOrthoCamera;
            m_activeCamera = m_omScene.ActivePerspectiveCamera;

            // Registers the wrappers so that ID lookups through GetBClass and OrthoCamera can find
            // the active cameras.
            m_sceneObjectManager.Add_OM_VRL_Object(new BCCamera(m_activeCamera, true));
            m_sceneObjectManager.Add_OM_VRL_Object(new BCCameraOrtho(m_activeOrthoCamera));

            CStateServiceProvider.Instance.SetState(new Visualization_ActiveCamera(m_activeCamera));
        }

        /// <summary>
        /// Set ortho-view properties:
        ///  - Save maya view
        ///  - Set ortho display type
        ///  - Round view.
        /// </summary>
        public void SetOrthoViewMenuHandler()
        {
            // Save happens while the old display type is still set, so the live view is read from
            // the right viewport before switching.
            AutoSaveActiveCamera();
            DisplayType = SceneWindowDisplayType.SingleOrtho;
            SetSingleView();
        }

        /// <summary>
        /// Set PerspectiveView Screen. 
        /// </summary>
        public void SetPerspectiveViewMenuHandler()
        {
            // Same order as SetOrthoViewMenuHandler: save, change the mode, then rebuild the
            // single view.
            AutoSaveActiveCamera();
            DisplayType = SceneWindowDisplayType.SinglePerspective;
            SetSingleView();
        }

        public void SetSingleView() {
            // The engine split is turned off first, so viewport 0 is the only viewport when the
            // camera is applied.
            SetCameraSplitMode(false, false, 0);

            if (DisplayType == SceneWindowDisplayType.SingleOrtho)
            {
                OrthoCamera.SetCamera(m_omScene.ActiveOrthoCamera, CAMERA_TYPE.FREE_ORTHO_CAMERA, 0);
            }
            else if (CStateServiceProvider.Instance.
                        GetState(typeof(Visualization_EngineMode)) !=
                     null
                 )
            {
                // In Hybrid mode the perspective camera is applied as PERSPECTIVE_CAMERA rather
                // than the free variant, and every other engine mode uses the free camera. When no
                // engine mode state exists, the free camera is used as well.
                IrrlichtMode mode = ((Visualization_EngineMode)CStateServiceProvider.Instance.
                    GetState(typeof(Visualization_EngineMode))).Value;

                // Ascent mode uses the same cameras as Standard mode.
                // In hybrid mode, the position of the perspective camera is defined
                // by Ascent-Simulation.

                if (mode == IrrlichtMode.Hybrid)
                {
                    ActiveCameraCC.SetCamera(m_omScene.ActivePerspectiveCamera, CAMERA_TYPE.PERSPECTIVE_CAMERA, 0);
                }
                else
                {
                    ActiveCameraCC.SetCamera(m_omScene.ActivePerspectiveCamera, CAMERA_TYPE.FREE_PERSPECTIVE_CAMERA, 0);
                }
            }
            else
            {
                ActiveCameraCC.SetCamera(m_omScene.ActivePerspectiveCamera, CAMERA_TYPE.FREE_PERSPECTIVE_CAMERA, 0);
            }
        }
        public void SetSplitView()
        {
            // Uses the last stored splitter percentage (60 unless changed).
            SetSplitView(SplitterPercentage);
        }
        public void SetSplitView(double splitPercentage)
        {
            // The engine split and DisplayType are set before synchronization, so the perspective
            // position is read from viewport 1. The ortho camera then goes to viewport 0 and the
            // perspective camera to viewport 1.
            SetCameraSplitMode(true, true, splitPercentage);
            DisplayType = SceneWindowDisplayType.Split;

            SetViewSynhronization();

            OrthoCamera.SetCamera(m_omScene.ActiveOrthoCamera, CAMERA_TYPE.FREE_ORTHO_CAMERA, 0);
            ActiveCameraCC.SetCamera(m_omScene.ActivePerspectiveCamera, CAMERA_TYPE.FREE_PERSPECTIVE_CAMERA, 1);
        }

        public void UnselectAllCameras()
        {
            // Unselect selected objects.
            foreach (Camera camera in m_omScene.Cameras)
            {
                // Only cameras with a registered wrapper can be deselected; others are skipped.
                if (m_sceneObjectManager.Contains(camera.ID))
                {
                    m_sceneObjectManager.GetBClass(camera.ID).Selected = false;
                }
            }
        }

        public void SetMultiView()
        {
            BuildMultiViewStructure();
            VisualizationRenderingLogic.Batch batch = VisualizationRenderingLogic.Batch.Instance;

            // The rectangles are added in layout order. Because each item's index equals its
            // position in the list, rectangle n belongs to viewport n.
            CCommandSetMultiviewMode command = new CCommandSetMultiviewMode();
            command.splitterThickness = 7;
            command.viewFractionRects = new List<CFractionRectangle>();

            foreach(MultiView item in m_multiViewLayout)
            {
                CFractionRectangle rect = new CFractionRectangle();
                rect.top = item.top;
                rect.left = item.left;
                rect.bottom = item.bottom;
                rect.right = item.right;
                command.viewFractionRects.Add(rect);
            }

            batch.AddCommand(command);

            // Each camera is queued into the same batch after the layout command, so the engine
            // receives the viewport layout and all camera assignments in one Run call. Cameras
            // that are neither perspective nor ortho are not assigned.
            foreach (MultiView item in m_multiViewLayout)
            {
                if (item.camera.Data.Type == CameraType.Perspective)
                {
                    item.camera.SetCamera(batch, CAMERA_TYPE.FREE_PERSPECTIVE_CAMERA, item.index);
                }
                else if (item.camera.Data.Type == CameraType.Ortho)
                {
                    item.camera.SetCamera(batch, CAMERA_TYPE.FREE_ORTHO_CAMERA, item.index);
                }
            }
            batch.Run();
        }

        /// <summary>
        /// Split mode command.
        /// </summary>
        /// <param name="isSplit"> True - Split, False no-Split </param>
        /// <param name="isVertical"> Does nothing anymore. </param>
        /// <param name="splitPercentage"> Split percentage passed to the engine. </param>
        private void SetCameraSplitMode(bool isSplit, bool isVertical, double splitPercentage)
        {
            CCommandBatch batch = new CCommandBatch();
            CCommandSetSplitMode command = new CCommandSetSplitMode();
            // isVertical is not read; only the on/off flag and the percentage reach the engine.
            command.bSetSplit = isSplit;
            command.splitPercentage = splitPercentage;

            // Double-click handling is turned off in the engine when either Edgtr.Inst.Red or
            // Edgtr.Inst.Bed is set.
            if (Edgtr.Inst.Red || Edgtr.Inst.Bed)
            {
                command.bIgnoreDoubleClick = true;
            }
            else
            {
                command.bIgnoreDoubleClick = false;
            }

            batch.AddCommandToList(command);
            m_engineControl.RunCommandBatch(batch);
        }

        public void SetMaxFrameRate(int frameRate)
        {
            m_engineControl.SetMaxFrameRate(frameRate);
        }

        public void SetInfoVisible(bool visible)
        {
            m_engineControl.SetInfoVisible(visible);
        }

        private BCCamera GetBClass(string omID)
        {
            // The cast assumes the registered object for this ID is a BCCamera; the result may be
            // null when no object is found.
            return (BCCamera)m_sceneObjectManager.GetBClass(omID);
        }

        public void SetCamera(Camera camera, CAMERA_TYPE type, int index)
        {
            // Cameras without a registered wrapper are silently skipped.
            BCCamera camBC = GetBClass(camera.ID);
            if (camBC != null)
            {
                camBC.SetCameraActive(type, index);
            }
        }

        public void SetCamera(Camera camera, CAMERA_TYPE type)
        {
            // The index follows the split layout: 1 while split, 0 otherwise. For an ortho camera
            // in Split this gives 1, so the Camera-only overload is the one that places ortho in
            // 0.
            SetCamera(camera, type, 
                DisplayType == SceneWindowDisplayType.Split ? 
                1 : 
                0);
        }
        public void RefreshBaseUnitSizedActiveCameras()
        {
            // Reapplies the scene's active cameras to their viewports for the current mode, with
            // the same mapping as SetSplitView and SetSingleView.
            if (DisplayType == SceneWindowDisplayType.Split)
            {
                OrthoCamera.SetCamera(m_omScene.ActiveOrthoCamera, CAMERA_TYPE.FREE_ORTHO_CAMERA, 0);
                ActiveCameraCC.SetCamera(m_omScene.ActivePerspectiveCamera, CAMERA_TYPE.FREE_PERSPECTIVE_CAMERA, 1);
            }
            else if (DisplayType == SceneWindowDisplayType.SingleOrtho)
            {
                OrthoCamera.SetCamera(m_omScene.ActiveOrthoCamera, CAMERA_TYPE.FREE_ORTHO_CAMERA, 0);
            }
            else
            {
                ActiveCameraCC.SetCamera(m_omScene.ActivePerspectiveCamera, CAMERA_TYPE.FREE_PERSPECTIVE_CAMERA, 0);
            }
        }

        public void SetCamera(Camera camera)
        {
            // Viewport mapping: in Split ortho goes to 0 and perspective to 1; in single modes
            // both go to 0, each with its free camera type.
            if (DisplayType == SceneWindowDisplayType.Split)
            {
                if (camera.Type == CameraType.Ortho)
                {
                    SetCamera(camera, CAMERA_TYPE.FREE_ORTHO_CAMERA, 0);
                }
                else
                {
                    SetCamera(camera, CAMERA_TYPE.FREE_PERSPECTIVE_CAMERA, 1);
                }
            }
            else
            {
                if (camera.Type == CameraType.Ortho)
                {
                    SetCamera(camera, CAMERA_TYPE.FREE_ORTHO_CAMERA, 0);
                }
                else
                {
                    SetCamera(camera, CAMERA_TYPE.FREE_PERSPECTIVE_CAMERA, 0);
                }
            }
        }
        #endregion

        private String GetActiveCameraId()
        {
            // Only single perspective reports the perspective camera; single ortho and Split both
            // report the ortho camera.
            if (DisplayType == SceneWindowDisplayType.SinglePerspective)
            {
                return m_activeCamera.ID;
            }

            return m_activeOrthoCamera.ID;
        }

        #region Multiviews
        public void BuildMultiViewStructure()
        {
            // Cleared first so that every call builds the layout from scratch and indices restart
            // at 0.
            m_multiViewLayout.Clear();

            // Bootstrap call: Use active camera.
            if (m_omScene.Config.Layout == null || m_omScene.Config.Layout.Component == null)
            {
                MultiView item = new MultiView();

                item.top = 0;
                item.left = 0;
                item.bottom = 1;
                item.right = 1;
                item.index = m_multiViewLayout.Count;
                item.camera = GetBClass(GetActiveCameraId());

                if (item.camera != null)
                {
                    m_multiViewLayout.Add(item);
                }
            }
            else // Use OMAware.
            {
                // The root covers the whole window; containers below split this rectangle into
                // smaller ones.
                TraverseComponent(m_omScene.Config.Layout.Component, 0, 0, 1, 1);
            }
        }

        /// <summary>
        /// Preorder traverse tree of components.
        /// </summary>
        private void TraverseComponent(Component component, double top, double left, double bottom, double right)
        {
            // Fills the layout depth first, so leaves are indexed from the first panel to the
            // last. Leaves become viewports with the rectangle passed in, and containers split
            // that rectangle between their two panels.
            MultiView item = new MultiView();

            // Width and height are inclusive.
            double width = right - left;
            double height = bottom - top;

            // At a leaf of a tree.
            if (component is Control)
            {
                Control control = (Control)component;
                String cameraId = string.Empty;

                // The property bag is parsed as XML and the text of its CameraID element is taken
                // as the camera ID.
                if (!string.IsNullOrEmpty(control.PropertyBag))
                {
                    XmlReader reader = new XmlTextReader(
                        new System.IO.StringReader(control.PropertyBag));
                    cameraId = reader.ReadElementString("CameraID");
                    reader.Close();
                }

                // The camera falls back to the active camera and, if that ID has no wrapper, to
                // the first camera in the scene list.
                if (string.IsNullOrEmpty(cameraId))
                {
                    // Default to active camera if not specified.
                    cameraId = GetActiveCameraId();
                }

                item.top = top;
                item.left = left;
                item.bottom = bottom;
                item.right = right;
                item.index = m_multiViewLayout.Count;
                item.camera = GetBClass(cameraId);
                if (item.camera == null)
                    // Did not find a camera by the id specified in the folder.
                {
                    // Use the first camera in the SceneList
                    item.camera = GetBClass(m_omScene.Cameras[0].ID);
                }

                m_multiViewLayout.Add(item);
            }
            else // At middle of a tree.
            {
                Container container = (Container)component;

                // Get ratio of left panel. Right is 1 - ratio.
                double ratio = 1 / container.DistanceRatio;

                // Vertical containers split along the width, keeping top and bottom; otherwise the
                // split is along the height, keeping left and right.
                if (container.Orientation == Orientation.Vertical)
                {
                    TraverseComponent(container.Panel1.Component,
                        top, left, bottom, width * ratio + left);
                    TraverseComponent(container.Panel2.Component,
                        top, width * ratio + left, bottom, right);
                }
                else
                {
                    TraverseComponent(container.Panel1.Component,
                        top, left, height * ratio + top, right);
                    TraverseComponent(container.Panel2.Component,
                        height * ratio + top, left, bottom, right);
                }
            }
        }
        #endregion
    }
}
