// Stand-in for the 3D engine control library: the scene the command batches build. The engine's
// renderer is not rebuilt; this holds what the commands set so that queries, results and the
// plain view can be answered from it.
using System.Collections.Generic;
using System.Drawing;
using Vector = ELDENIA.Arena3D.Design.Vector;

namespace EngineLibrary
{
    /// <summary>State of the engine control's scene: nodes, lights, cameras and the view layout.</summary>
    public class EngineScene
    {
        /// <summary>Scene nodes (lights included) by node ID.</summary>
        public readonly SortedDictionary<int, SceneNodeState> Nodes = new SortedDictionary<int, SceneNodeState>();

        /// <summary>Cameras by camera (view) index.</summary>
        public readonly SortedDictionary<int, CameraState> Cameras = new SortedDictionary<int, CameraState>();

        /// <summary>Relations between parts of nodes.</summary>
        public readonly List<CRelation> Relations = new List<CRelation>();

        public bool SplitMode;
        public bool SplitVertical;
        public double SplitPercentage;
        public int SplitterThickness;
        public bool IgnoreDoubleClick;
        /// <summary>View rectangles of the multiview layout; empty with one view or the split.</summary>
        public readonly List<CFractionRectangle> ViewRects = new List<CFractionRectangle>();

        public bool EventResponseMode;
        public bool AllowKeyModeSwitching;
        public IrrlichtMode Mode = IrrlichtMode.Edg;

        public bool GridVisible;
        public double GridMajorSpacing;
        public double GridSize;
        public Color GridMajorColor;
        public Color GridColor;
        public Color BackgroundColor;
        public double SkyTexturePercentage;
        public double SkyHalfSpherePercentage;
        public bool HasSkyTexture;
        public double Speed = 1;
        public int MaxFrameRate;
        public bool InfoVisible;
        public bool CamerasSynchronized;

        private int m_nextNodeID;

        /// <summary>Hands out the next node ID (0, 1, 2 ...).</summary>
        public int NewNodeID()
        {
            return m_nextNodeID++;
        }

        /// <summary>The lights of the scene, in node ID order.</summary>
        public List<SceneNodeState> Lights
        {
            get
            {
                List<SceneNodeState> lights = new List<SceneNodeState>();
                foreach (SceneNodeState node in Nodes.Values)
                    if (node.Light != null)
                        lights.Add(node);
                return lights;
            }
        }

        /// <summary>Number of views the control shows: the multiview rectangles, two when split, else one.</summary>
        public int ViewCount
        {
            get
            {
                if (ViewRects.Count > 0)
                    return ViewRects.Count;
                return SplitMode ? 2 : 1;
            }
        }

        public SceneNodeState GetNode(int nodeID)
        {
            SceneNodeState node;
            Nodes.TryGetValue(nodeID, out node);
            return node;
        }
    }

    /// <summary>One scene node: its placement, flags, parts and what the commands did to them.</summary>
    public class SceneNodeState
    {
        public int ID;
        public int ParentID = -1;
        public Vector Position = new Vector();
        public Vector Rotation = new Vector();
        public Vector Scale = new Vector(1, 1, 1);
        public bool Visible = true;
        public bool Selected;
        public bool Locked;
        public bool OnTop;
        public bool ExtendsGrid;
        public bool MultiScale;
        public bool IsBackground;
        public int AttachedCamera = -1;
        public int HideAfterMilliseconds = -1;
        public CNodeStructure Structure = new CNodeStructure();
        /// <summary>Set for a light node.</summary>
        public LightState Light;
        /// <summary>Visibility of parts, by kind and index; a part not listed is visible.</summary>
        public readonly Dictionary<KeyValuePair<EDT_GO_TYPE, int>, bool> ItemVisibility = new Dictionary<KeyValuePair<EDT_GO_TYPE, int>, bool>();
        public readonly Dictionary<KeyValuePair<EDT_GO_TYPE, int>, Vector> ItemPositions = new Dictionary<KeyValuePair<EDT_GO_TYPE, int>, Vector>();
        public readonly Dictionary<KeyValuePair<EDT_GO_TYPE, int>, Vector> ItemRotations = new Dictionary<KeyValuePair<EDT_GO_TYPE, int>, Vector>();
        public readonly Dictionary<KeyValuePair<EDT_GO_TYPE, int>, Vector> ItemScales = new Dictionary<KeyValuePair<EDT_GO_TYPE, int>, Vector>();
        public readonly Dictionary<KeyValuePair<EDT_GO_TYPE, int>, bool> ItemSelectable = new Dictionary<KeyValuePair<EDT_GO_TYPE, int>, bool>();
        public readonly Dictionary<KeyValuePair<EDT_GO_TYPE, int>, bool> ItemActions = new Dictionary<KeyValuePair<EDT_GO_TYPE, int>, bool>();
        public readonly Dictionary<EActionType, bool> NodeActions = new Dictionary<EActionType, bool>();
        public readonly List<CBitmapSize> BitmapSizes = new List<CBitmapSize>();
        /// <summary>Mesh animation, set by CCommandSetMeshAnimation.</summary>
        public MeshAnimationState Animation;
        /// <summary>Points of the last linear transfer, set by CCommandNodeLinearTransfer.</summary>
        public List<Vector> TransferPath;
        public double TransferDuration;

        public bool IsItemVisible(EDT_GO_TYPE type, int index)
        {
            bool visible;
            return !ItemVisibility.TryGetValue(new KeyValuePair<EDT_GO_TYPE, int>(type, index), out visible) || visible;
        }
    }

    public class LightState
    {
        public EnumLightType Type;
        public double Radius;
        public Color Color;
        public Color AmbientColor;
        public Color SpecularColor;
        public double FallOff;
        public bool CastShadow;
    }

    public class MeshAnimationState
    {
        public int MeshIndex;
        public int StartFrame;
        public int EndFrame;
        public double Speed;
        public bool Loop;
    }

    public class CameraState
    {
        public int Index;
        public CAMERA_TYPE Type;
        public Vector Position = new Vector();
        public Vector Target = new Vector();
        public double Near;
        public double Far;
        public double Width;
        public double FOV;
        public double RotationSpeed;
        public double TranslationSpeed;
        public double ZoomSpeed;
        public double RotationX;
        public double Zoom;

        /// <summary>True for a camera whose rays run parallel.</summary>
        internal bool Ortho
        {
            get { return Type == CAMERA_TYPE.FREE_ORTHO_CAMERA || Type == CAMERA_TYPE.CAMERA_TYPE_ORTHO || Type == CAMERA_TYPE.Ortho || Type == CAMERA_TYPE.PARALLEL; }
        }

        internal object MemberwiseCopy()
        {
            return MemberwiseClone();
        }
    }
}
