/*
 * Wraps a station name as an editor toolbox group, extends a visualization business object, and
 * defines a rendering node that draws a camera. VDCStationGroup keeps the station name as its
 * display name and derives its ID by appending "_GROUP". BCVisualization2 loads or creates
 * documents, adds a BCScene child when 3D design data exists, and builds that scene on demand with
 * default lights, units and any missing application graphic resources. When a new document's
 * template asks for them, it queues tasks that open the dashboard or scene editor, each gated on
 * the DataAccess_DocumentOpened state. CameraNode draws a camera mesh and a wireframe frustum, and
 * sends CCommandSetCamera commands through a Batch. Init must run before Create or any SetCamera
 * call, since all of them read the camera set there.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.VirtualDataClasses;
using ELDENIA.ADK.UI.Services;
using ELDENIA.Arena3D.Design;
using VisualizationServices = ELDENIA.Arena.UI.Services.Visualization;
using EngineLibrary;

namespace ELDENIA.Arena.Logic
{
    #region VirtualDataClass

    /// <summary>
    /// A VirtualDataClass for representing a Station group in the 3D Editor Toolbox, grouping all the 
    /// Location nodes for a given station together: all locations for station "Station_1" will be grouped under
    /// a VDCStationGroup with m_ID == "Station_1_GROUP" (this naming is VERY IMPORTANT!).
    /// </summary>
    public class VDCStationGroup : VirtualDataClass
    {
        /// <summary>
        /// Holds the station name unchanged, so Name returns it while m_ID carries the suffixed
        /// form.
        /// </summary>
        private string _groupName;
        public VDCStationGroup(string stationName)
            : base(stationName) // use stationName as our data object
        {
            _groupName = stationName; // use "StationName" as our group name
            // For example, "Station_1" gives the ID "Station_1_GROUP".
            m_ID = string.Format("{0}_GROUP", stationName);
            // The group is marked valid without any check of stationName.
            m_IsValid = true;
        }
        public override string Name { get { return _groupName; } }
    }

    #endregion // VirtualDataClass

}
namespace ELDENIA.Arena.Logic
{
    #region BCObject wrappers

    /// <summary>
    /// Use this to wrap up a ELDENIA.Arena3D.Design.Visualization object.
    /// The BCVisualization will return a list of explorer children (BCExplorerBase derived) by overriding GetChildren(),
    /// including a BCScene when the visualization has 3D design data.
    /// </summary>
    [ADK.UI.Registration.BusinessClass("ELDENIA.Arena3D.Design.Visualization")]
    public class BCVisualization2 : BCVisualization
    {
        #region Overrides

        /// <summary>
        /// Passes path and writeAccess straight to Visualization.LoadDocument and wraps the result.
        /// </summary>
        static public BCVisualization2 LoadDocument(string path, bool writeAccess)
        {
            var viz = Arena3D.Design.Visualization.LoadDocument(path, writeAccess);
            return new BCVisualization2(viz);
        }

        /// <summary>
        /// The template string picks what is added. "3D and Dashboard" matches both branches, so it
        /// gets both a dashboard and a scene. Any other value, including null, gives a document
        /// with neither. Each document is stamped with the current build version.
        /// </summary>
        static public BCVisualization CreateDocument(string template)
        {
            var bc = new BCVisualization2(Arena3D.Design.Visualization.CreateDocument());
            bc.Data.AppBuildNumberCreated = ELDENIA.ADKSetup.ProductInfo.BuildVersion;
            if (template == "Dashboard" || template == "3D and Dashboard")
            {
                var bcd = BCDashboards.AddDashboard(bc.Data);
                // The task pairs a condition that reads the DataAccess_DocumentOpened boolean
                // state with an action that opens the editor for the new dashboard.
                ApplicationServerServiceProvider.Instance.AddTask<BCDashboard>(
                    () => ((StateBoolean)CStateServiceProvider.Instance.GetState(typeof(DataAccess_DocumentOpened))).Value,
                    (BCDashboard bcd1) => { EditorWindowsServiceProvider.Instance.OpenEditor(bcd1); },
                    bcd);
            }
            if (template == "3D" || template == "3D and Dashboard")
            {
                // CreateScene builds the design only when none exists, so the scene wraps
                // whichever design the document holds.
                var bcs = bc.CreateScene();
                ApplicationServerServiceProvider.Instance.AddTask<BCScene>(
                    () => ((StateBoolean)CStateServiceProvider.Instance.GetState(typeof(DataAccess_DocumentOpened))).Value,
                    (BCScene bc1) => { EditorWindowsServiceProvider.Instance.OpenEditor(bc1); },
                    bcs);
            }
            return bc;
        }

        /// <summary>
        /// Wraps the raw visualization in a DataMemberInfo and chains to the other constructor.
        /// </summary>
        public BCVisualization2(Arena3D.Design.Visualization obj) : this(new ADK.UI.DataMemberInfo(obj))
        {
        }
        public BCVisualization2(ADK.UI.DataMemberInfo data) : base(data)
        {
        }

        /// <summary>
        /// Starts from the base children and appends one new BCScene when 3D design data exists.
        /// Each call creates fresh wrapper instances.
        /// </summary>
        public override ADK.UI.BusinessClasses.BCExplorerBase[] GetChildren()
        {
            // if this BCVisualization has 3D design data, add its scene
            var children = new System.Collections.Generic.List<ADK.UI.BusinessClasses.BCExplorerBase>();
            children.AddRange(base.GetChildren());
            // ReferenceEquals tests for null without going through any == operator the design type
            // may overload.
            if ((!ReferenceEquals(Data.SceneDesign, null)))
            {
                children.Add(new BCScene(Data.SceneDesign));
            }
            return children.ToArray();
        }

        /// <summary>
        /// Builds a new wrapper on every read and does no null check. CreateScene reads it only
        /// after making sure a design exists.
        /// </summary>
        public BCScene SceneDesign
        {
            get
            {
                return new BCScene(Data.SceneDesign);
            }
        }

        /// <summary>
        /// Handles only the scene data class. An empty DataClass or any other class returns false
        /// and leaves InsertedList untouched.
        /// </summary>
        public override bool Insert(ELDENIA.ADK.UI.BusinessClasses.InsertInfo info)
        {
            if (!String.IsNullOrEmpty(info.DataClass))
            {
                ADK.UI.BusinessClasses.BCBase newScene = null;
                switch (info.DataClass)
                {
                    // new scene
                    case "ELDENIA.Arena3D.Design.Scene":
                        var edgtr = ELDENIA.Edgtr.Inst;
                        // A scene is created only when either flag on Edgtr.Inst is set. Otherwise
                        // newScene stays null and Insert returns false.
                        if (edgtr.Sedu || edgtr.Nied)
                        {
                            newScene = CreateScene();
                        }
                        break;
                }

                if (newScene != null)
                {
                    // On success, InsertedList holds exactly the one new scene wrapper.
                    info.InsertedList = new object[] { newScene };
                    return true;
                }
            }
            return false;
        }

        public BCScene CreateScene()
        {
            if (ReferenceEquals(Data.SceneDesign, null))
            {
                // Setup order: create the design, add the lights named by GetLights, set the
                // units, then register the graphic resources.
                var design = Data.SetSceneDesignScene();
                // setup default lights
                var lightNames = Logic.BCSceneRoot.GetLights(design);
                Logic.BCSceneRoot.CreateSceneLights(design, lightNames);
                
                // Base and display units are both millimetres in a metric region and inches
                // otherwise.
                design.BaseUnit = design.DisplayUnit = ADK.UI.ExecutionDriver.UserRegionInfo.IsMetric ? (UnitType.Millimeter) : UnitType.Inch;
                string templateXML;
                var container = Data.Library.GraphicResources;
                string resourceTypeName;
                ResourceFile appResourceFromContainer;
                // Walks every value of ApplicationGraphicResourceType. The four values listed
                // first are skipped, and every other type gets a library resource.
                foreach (VisualizationServices.ApplicationGraphicResourceType resourceType in
                            Enum.GetValues(typeof(VisualizationServices.ApplicationGraphicResourceType)))
                {
                    switch (resourceType)
                    {
                        case VisualizationServices.ApplicationGraphicResourceType.Undefined:
                        case VisualizationServices.ApplicationGraphicResourceType.FontCourier:
                        case VisualizationServices.ApplicationGraphicResourceType.Intersection:
                        case VisualizationServices.ApplicationGraphicResourceType.Transporter:
                            break;

                        default:
                            // Looks the resource up in the library by the provider's file ID. Only
                            // absent ones are added, so calling this again creates no duplicates.
                            resourceTypeName = VisualizationServices.GraphicResourceProvider.GetApplicationResourceFileIdByType(resourceType);
                            appResourceFromContainer = Data.Library.GraphicResources[resourceTypeName];
                            if (ReferenceEquals(appResourceFromContainer, null))
                            {
                                // lets add this new one ......
                                templateXML =
                                    (@"<?xml version='1.0' encoding='utf-16'?>
<ResourceFile>
    <ID>{ID}</ID>
    <IsApplicationResource>True</IsApplicationResource>
    <Name>{NAME}</Name>
    <NumberOfFrames>1</NumberOfFrames>
    <Type>Mesh</Type>
</ResourceFile>").Replace("{ID}", resourceTypeName);

                                templateXML = templateXML.Replace("{NAME}", resourceType.ToString());
                                // For Static2D the Mesh type text is swapped for Group's name. The
                                // Replace runs over the whole template string.
                                if (resourceType == VisualizationServices.ApplicationGraphicResourceType.Static2D)
                                {
                                    templateXML = templateXML.Replace(ELDENIA.Arena3D.Design.ResourceType.Mesh.ToString(),
                                        ELDENIA.Arena3D.Design.ResourceType.Group.ToString());
                                }
                                container.AddFromXmlTemplate(templateXML, true);
                            }
                            break;
                    }
                }
            }
            // Returns a new wrapper whether or not a design was created in this call.
            return SceneDesign;
        }

        /// <summary>
        /// Builds a two-step navigation path: the tool windows service, then
        /// DocumentExplorerToolWindow keyed by this document's ID. Navigation aborts if a step
        /// fails.
        /// </summary>
        private ADK.UI.Navigation.NavigationInfo GetNavigationInfo()
        {
            var segments = new ADK.UI.Navigation.NavigationSegment[2];
            segments[0] = new ADK.UI.Navigation.NavigationSegment(ADK.UI.Services.ToolWindowsServiceProvider.Instance.ID);
            segments[1] = new ADK.UI.Navigation.NavigationSegment("DocumentExplorerToolWindow", new ADK.UI.Navigation.NavigationAttribute[] { new ADK.UI.Navigation.NavigationAttribute(ADK.UI.Navigation.NavigationAttributeType.Key, Data.ID) });

            var info = new ADK.UI.Navigation.NavigationInfo(segments, ELDENIA.ADK.UI.Navigation.NavigationFailureRule.Abort);
            return info;
        }
        #endregion
    }


    #endregion

}

namespace ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic
{
    ///<c> 
    ///CameraNode: 
    ///A CameraNode (RL class) contains the code to specify how to select, hit test, and lasso test its graphics representation.
    ///</c> 
    [RLClass]
    public class CameraNode : BaseSceneNode
    {
        /// <summary>
        /// Null until Init runs. SetCamera, SetCameraWithZeroPosition, SetPositionAndTarget and
        /// GetFrustumPoints all read it.
        /// </summary>
        protected Arena3D.Design.Camera m_omCamera = null;
        /// <summary>
        /// When true, mesh, frustum, visibility, selection, color, delete and transform calls
        /// return early, while camera commands are still sent.
        /// </summary>
        protected bool m_NoMesh;

        public CameraNode(Batch batch, string name, bool noMesh = false)
            : base(batch, name)
        {
            m_NoMesh = noMesh;
        }

        /// <summary>
        ///Initializes a CameraNode with as OM camera.
        /// </summary>
        public virtual void Init(Camera camera)
        {
            m_omCamera = camera;
            // Overwrites the camera's Rotation with HorizontalAngle2 of the position-minus-target
            // vector, so the stored rotation follows the view direction.
            m_omCamera.Rotation = (m_omCamera.Position - m_omCamera.Target).HorizontalAngle2;
        }

        /// <summary>
        ///Creates the camera graphic (for 3D only).
        /// </summary>
        public override void Create(Batch batch)
        {
            if (m_NoMesh)
                return;

            // Adds the camera mesh one unit up the Y axis, with both the offset and the size
            // multiplied by ApplicationMeshesScale.
            AddMesh(VisualizationServices.GraphicResourceProvider.Instance.GetApplicationResource(VisualizationServices.ApplicationGraphicResourceType.Camera),
                new Vector(0, 1, 0) * VisualizationServices.GraphicResourceProvider.ApplicationMeshesScale, Vector.Empty,
                VisualizationServices.GraphicResourceProvider.ApplicationMeshesScale);
            // Geometry must be added before CreateNode. Actions are disabled and the frustum
            // hidden afterwards, so the frustum only appears once the node is selected.
            AddFrustum(batch);
            CreateNode(batch);
            DisableAction(batch, EActionType.eActionTypeNewAction);
            DisableAction(batch, EActionType.eActionTypeLasso);
            SetVisibleFrustrum(batch, false);
        }

        public override void SetEditStateVisibility(Batch batch, bool flag)
        {
            if (!m_NoMesh)
                base.SetEditStateVisibility(batch, flag);
        }

        public void SetVisibleFrustrum(Batch batch, bool flag)
        {
            if (!m_NoMesh)
            {
                // Covers eight graphic objects, matching the eight lines AddFrustum adds: four
                // from the origin and four around the far rectangle.
                for (int i = 0; i < 8; i++)
                    SetVisible(batch, EDT_GO_TYPE.eGraphicObject, i, flag);

                SetVisible(batch, EDT_GO_TYPE.ePlane, 1, flag);
            }
        }

        /// <summary>
        ///Changes the color of the camera graphic when the node is selected.
        /// </summary>
        public override void SetSelected(Batch batch, bool flag)
        {
            if (!m_NoMesh)
            {
                base.SetSelected(batch, flag);
                // Frustum visibility follows the selection state.
                SetVisibleFrustrum(batch, flag);
            }
        }

        public override void Delete(Batch batch)
        {
            if (m_NoMesh)
                return;
            base.Delete(batch);
        }

        /// <summary>
        ///Sets the mesh color for the camera icon.
        /// </summary>
        public override void SetMeshColor(Batch batch, int meshIndex, System.Drawing.Color color)
        {
            if (m_NoMesh)
                return;
            base.SetMeshColor(batch, meshIndex, color);
        }

        public virtual void SetCameraActive(CAMERA_TYPE type, int index)
        {
            Batch batch = Batch.Instance;
            // Index 1 is the active camera. It is sent with a zero position and has the mesh
            // attached, while other indices get the full camera position and target. Run sends the
            // batched commands.
            if (index == 1) // active camera
            {
                SetCameraWithZeroPosition(batch, index);
                AttachMeshToCamera(batch, index);
            }
            else
            {
                SetCamera(batch, type, index);
            }

            batch.Run();
        }

        /// <summary>
        ///Sends the camera definition to the graphics engine.
        /// </summary>
        public virtual void SetCamera(Batch batch, CAMERA_TYPE type, Vector position, Vector target, int width, double near, double far, double FOV, int index)
        {
            // Near and far are truncated to integers. FOV goes from degrees to radians, so 45
            // becomes about 0.785.
            EngineLibrary.CCommandSetCamera cmd = new EngineLibrary.CCommandSetCamera();
            cmd.cameraType = type;
            cmd.cameraWidth = width;
            cmd.cameraIndex = (uint)index;
            cmd.position = position;
            cmd.target = target;
            cmd.cameraNear = (int)near;
            cmd.cameraFar = (int)far;
            cmd.FOV = FOV * Math.PI / 180.0;
            batch.AddCommand(this, cmd);
        }

        public virtual void SetCamera(Batch batch, CAMERA_TYPE type, int index)
        {
            var cam = m_omCamera;
            SetCamera(batch, type, cam.Position, cam.Target, System.Convert.ToInt32(cam.Width),
                cam.Near, cam.Far, cam.FOV, index);
        }

        public void SetPositionAndTarget(CAMERA_TYPE type, Vector position, Vector target, int index)
        {
            var cam = m_omCamera;
            Batch batch = Batch.Instance;
            // Width is sent as 0, and near, far and FOV come from the camera. The batch runs at
            // once.
            SetCamera(batch, type, position, target, 0, cam.Near, cam.Far, cam.FOV, index);
            batch.Run();
        }

        /// <summary>
        ///Sends the camera definition with the camera position set at 0 to the graphics engine.
        /// </summary>
        public virtual void SetCameraWithZeroPosition(Batch batch, int index)
        {
            var cam = m_omCamera;
            // Always uses PanningMode with the position at Vector.Empty, whatever type the caller
            // passed to SetCameraActive.
            SetCamera(batch, CAMERA_TYPE.PanningMode, Vector.Empty, cam.Target, 0, cam.Near, cam.Far, cam.FOV, index);
        }

        /// <summary>
        ///Attaches the camera graphic to its camera in the graphics engine.
        /// </summary>
        public void AttachMeshToCamera(Batch batch, int index)
        {
            if (m_NoMesh)
                return;
            // Links this node's ID to the engine camera index so the mesh moves with that camera.
            EngineLibrary.CCommandAttachNodeToCamera cmd = new EngineLibrary.CCommandAttachNodeToCamera();
            cmd.cameraID = index;
            cmd.nodeID = this.ID;
            batch.AddCommand(this, cmd);
        }

        #region private methods


        private void AddFrustum(Batch batch)
        {
            // Starting j at 3 makes the first edge join point 3 to point 0, which closes the
            // rectangle. The loop covers i = 0..3, so point 4, the center, gets no lines.
            Vector[] frustumPoints = GetFrustumPoints(batch);
            int j = 3;

            // Create 4 triangles joined by lines and the points in the top plane
            for (int i = 0; i < frustumPoints.Length - 1; ++i)
            {
                // Line from Position
                AddLine(Vector.Empty, frustumPoints[i], System.Drawing.Color.LightGray, true);

                // Lines in top plane
                AddLine(frustumPoints[j], frustumPoints[i], System.Drawing.Color.LightGray, true);
                j = i;
            }

            // Marks the far-plane center with a MidPoint mesh at twice the application mesh scale.
            double scale = 2.0;
            AddMesh(VisualizationServices.GraphicResourceProvider.Instance.GetApplicationResource(VisualizationServices.ApplicationGraphicResourceType.MidPoint),
                frustumPoints[4], Vector.Empty, new Vector((scale), (scale), (scale)) * VisualizationServices.GraphicResourceProvider.ApplicationMeshesScale);
        }


        private Vector[] GetFrustumPoints(Batch batch)
        {
            Vector[] frustumPoints = new Vector[5];
            var viewSize = batch.EngineControl.Size;
            // Aspect is height over width, so an 800×600 view gives 0.75.
            var aspect = (double)viewSize.Height / batch.EngineControl.Size.Width;

            Vector relPos = this.m_omCamera.Position - this.m_omCamera.Target;
            Vector up = new Vector(0, 0, 1);
            Vector axisCorrect = new Vector(1, 0, 0);
            // PI·FOV/360 is half the FOV in radians, so this is the half-extent at the target's
            // distance. With FOV 90 and distance 10, tan(45°)·10 = 10.
            Vector dimUpScaleVector = Math.Tan(System.Math.PI * this.m_omCamera.FOV / 360) * relPos.Length;
            Vector upVector = up * dimUpScaleVector;
            Vector dimRightScaleVector = dimUpScaleVector;
            Vector rightVector = axisCorrect * dimRightScaleVector;

            // Only the up vector is scaled. With aspect 0.75 and half-extent 10, the vertical half
            // is 7.5 and the horizontal half is 10.
            upVector *= aspect;
            // Resets the offset to (0, -distance, 0), which builds the frustum in a local frame
            // looking down -Y at the camera-to-target distance.
            relPos.Set(0, -(relPos.Length), 0);

            // Corners run bottom-right, top-right, top-left, bottom-left. Point 4 is the center of
            // that rectangle.
            frustumPoints[0] = rightVector - upVector + relPos;
            frustumPoints[1] = upVector + rightVector + relPos;
            frustumPoints[2] = upVector - rightVector + relPos;
            frustumPoints[3] = -upVector - rightVector + relPos;
            frustumPoints[4] = relPos;

            return frustumPoints;
        }

        #endregion // private methods

        public override void SetPosRotScale(Batch batch, Arena3D.Design.SceneNode node)
        {
            if (m_NoMesh)
                return;

            // Position and rotation come from the scene node, but scale is always the application
            // mesh scale, not the node's own scale.
            SetPosition(batch, node.Position, false);
            SetRotation(batch, node.Rotation);
            SetScale(batch, VisualizationServices.GraphicResourceProvider.ApplicationMeshesScale);
        }
    } // CameraNode

}
