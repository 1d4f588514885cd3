// Stand-in for the 3D engine control library: the commands a CCommandBatch carries. Each one applies
// itself to the control's scene (EngineScene) and gives back a result; nothing is rendered.
using System;
using System.Collections.Generic;
using System.Drawing;
using ELDENIA.Arena.UI.Visualization.StreamConversions;
using Vector = ELDENIA.Arena3D.Design.Vector;

namespace EngineLibrary
{
    /// <summary>Base of the engine commands.</summary>
    public abstract class CCommand
    {
        /// <summary>Applies the command to the scene; called by EngineLibraryControl.RunCommandBatch.</summary>
        protected internal abstract CCommandResult Execute(EngineScene scene);

        internal static Vector Copy(Vector v)
        {
            return v == null ? new Vector() : v.Clone();
        }

        internal static KeyValuePair<EDT_GO_TYPE, int> Key(EDT_GO_TYPE type, int index)
        {
            return new KeyValuePair<EDT_GO_TYPE, int>(type, index);
        }
    }

    /// <summary>A command that works on one existing node; it fails when the node is not in the scene.</summary>
    public abstract class CNodeCommand : CCommand
    {
        public int nodeID;

        protected internal override CCommandResult Execute(EngineScene scene)
        {
            SceneNodeState node = scene.GetNode(nodeID);
            if (node == null)
                return new CCommandResult(false);
            return Apply(scene, node);
        }

        protected abstract CCommandResult Apply(EngineScene scene, SceneNodeState node);
    }

    /// <summary>An ordered list of commands run together by EngineLibraryControl.RunCommandBatch.</summary>
    public class CCommandBatch
    {
        private readonly List<CCommand> m_commands = new List<CCommand>();

        public void AddCommandToList(CCommand command)
        {
            m_commands.Add(command);
        }

        /// <summary>The commands in the order they were added.</summary>
        public List<CCommand> Commands
        {
            get { return m_commands; }
        }
    }

    #region Nodes

    public class CCommandAddSceneNode : CCommand
    {
        public int nodeID;
        public CNodeStructure nodeStructure;
        public Vector position;
        public Vector rotation;
        public Vector scale;
        public bool bExtendsGrid;
        public bool bMultiScale;
        public bool bIsBackground;

        /// <summary>The node gets its ID from the control at once, so the caller can use it before the batch runs.</summary>
        public CCommandAddSceneNode(EngineLibraryControl control)
        {
            nodeID = control.Scene.NewNodeID();
        }

        protected internal override CCommandResult Execute(EngineScene scene)
        {
            SceneNodeState node = new SceneNodeState();
            node.ID = nodeID;
            node.Structure = nodeStructure ?? new CNodeStructure();
            node.Position = Copy(position);
            node.Rotation = Copy(rotation);
            node.Scale = scale == null ? new Vector(1, 1, 1) : scale.Clone();
            node.ExtendsGrid = bExtendsGrid;
            node.MultiScale = bMultiScale;
            node.IsBackground = bIsBackground;
            scene.Nodes[nodeID] = node;
            return new CCommandResultInt(nodeID);
        }
    }

    public class CCommandDeleteSceneNode : CNodeCommand
    {
        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            scene.Nodes.Remove(nodeID);
            scene.Relations.RemoveAll(r => r.Address_Node_ID == nodeID || r.Rel_Node_ID == nodeID);
            return new CCommandResult();
        }
    }

    public class CCommandAddSceneNodeRelations : CCommand
    {
        public CNodeRelations NodeRelations;

        protected internal override CCommandResult Execute(EngineScene scene)
        {
            if (NodeRelations != null && NodeRelations.Relations != null)
                scene.Relations.AddRange(NodeRelations.Relations);
            return new CCommandResult();
        }
    }

    public class CCommandSetNodeParent : CNodeCommand
    {
        public int parentID;

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            if (scene.GetNode(parentID) == null)
                return new CCommandResult(false);
            node.ParentID = parentID;
            return new CCommandResult();
        }
    }

    public class CCommandRemoveNodeParent : CNodeCommand
    {
        public int parentID;

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            node.ParentID = -1;
            return new CCommandResult();
        }
    }

    public class CCommandSetNodePosition : CNodeCommand
    {
        public Vector position;
        public bool EnabledBackNotification;

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            node.Position = Copy(position);
            return new CCommandResult();
        }
    }

    public class CCommandSetNodeRotation : CNodeCommand
    {
        public Vector rotation;

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            node.Rotation = Copy(rotation);
            return new CCommandResult();
        }
    }

    public class CCommandSetNodeScale : CNodeCommand
    {
        public Vector scale;

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            node.Scale = Copy(scale);
            return new CCommandResult();
        }
    }

    public class CCommandSetNodeSelection : CNodeCommand
    {
        public bool select;

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            node.Selected = select;
            return new CCommandResult();
        }
    }

    public class CCommandSetNodeVisibility : CNodeCommand
    {
        public bool visible;

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            node.Visible = visible;
            return new CCommandResult();
        }
    }

    public class CCommandSetNodeLock : CNodeCommand
    {
        public bool isLocked;

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            node.Locked = isLocked;
            return new CCommandResult();
        }
    }

    public class CCommandMoveOnTop : CNodeCommand
    {
        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            node.OnTop = true;
            return new CCommandResultVector(node.Position);
        }
    }

    public class CCommandHideNodeAfterMilliseconds : CNodeCommand
    {
        public int nOfMilliseconds;

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            node.HideAfterMilliseconds = nOfMilliseconds;
            return new CCommandResult();
        }
    }

    public class CCommandSetActionsOnNode : CNodeCommand
    {
        public EActionType actionType;
        public bool allowAction;

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            node.NodeActions[actionType] = allowAction;
            return new CCommandResult();
        }
    }

    /// <summary>Bounding box of a node from the places of its parts (the stand-in has no mesh geometry).</summary>
    public class CCommandGetNodeBB : CNodeCommand
    {
        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            List<Vector> points = new List<Vector>();
            foreach (CMesh mesh in node.Structure.Meshes) points.Add(mesh.Position);
            foreach (CBitmap bitmap in node.Structure.Bitmaps) points.Add(bitmap.Position);
            foreach (CLabel label in node.Structure.Labels) points.Add(label.Position);
            foreach (CLine line in node.Structure.Lines) { points.Add(line.Start); points.Add(line.End); }
            foreach (CPolygon polygon in node.Structure.Polygons)
                foreach (CPolygonPoint point in polygon.PolygonPoints) points.Add(point.Position);
            return Box(node, points);
        }

        internal static CCommandResult Box(SceneNodeState node, List<Vector> points)
        {
            points.RemoveAll(p => p == null);
            if (points.Count == 0)
                points.Add(new Vector());
            Vector min = new Vector(double.MaxValue, double.MaxValue, double.MaxValue);
            Vector max = new Vector(double.MinValue, double.MinValue, double.MinValue);
            foreach (Vector p in points)
            {
                double x = node.Position.X + p.X * node.Scale.X, y = node.Position.Y + p.Y * node.Scale.Y, z = node.Position.Z + p.Z * node.Scale.Z;
                min.Set(Math.Min(min.X, x), Math.Min(min.Y, y), Math.Min(min.Z, z));
                max.Set(Math.Max(max.X, x), Math.Max(max.Y, y), Math.Max(max.Z, z));
            }
            return new CCommandResultTwoVectors(min, max);
        }
    }

    public class CCommandGetNodeItemBB : CNodeCommand
    {
        public int elemID;
        public EDT_GO_TYPE elemType;

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            List<Vector> points = new List<Vector>();
            CNodeStructure s = node.Structure;
            switch (elemType)
            {
                case EDT_GO_TYPE.EDT_GO_MESH:
                    if (elemID < 0 || elemID >= s.Meshes.Count) return new CCommandResult(false);
                    points.Add(s.Meshes[elemID].Position);
                    break;
                case EDT_GO_TYPE.EDT_GO_BITMAP:
                    if (elemID < 0 || elemID >= s.Bitmaps.Count) return new CCommandResult(false);
                    points.Add(s.Bitmaps[elemID].Position);
                    break;
                case EDT_GO_TYPE.EDT_GO_LINE:
                    if (elemID < 0 || elemID >= s.Lines.Count) return new CCommandResult(false);
                    points.Add(s.Lines[elemID].Start);
                    points.Add(s.Lines[elemID].End);
                    break;
                case EDT_GO_TYPE.EDT_GO_TYPE_POLYGON:
                    if (elemID < 0 || elemID >= s.Polygons.Count) return new CCommandResult(false);
                    foreach (CPolygonPoint point in s.Polygons[elemID].PolygonPoints) points.Add(point.Position);
                    break;
                default:
                    return new CCommandResult(false);
            }
            return CCommandGetNodeBB.Box(node, points);
        }
    }

    #endregion

    #region Node items

    public class CCommandAddMeshToSceneNode : CNodeCommand
    {
        public int layerId;
        public int objectIndex;
        public string fileName;
        public CStreamObject stream;
        public Vector position;
        public Vector rotation;
        public Vector scale;
        public Color color;

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            CMesh mesh = new CMesh();
            mesh.itemID = node.Structure.Meshes.Count;
            mesh.LayerID = layerId;
            mesh.FileName = fileName;
            mesh.Position = Copy(position);
            mesh.Rotation = Copy(rotation);
            mesh.Scale = scale == null ? new Vector(1, 1, 1) : scale.Clone();
            mesh.Color = color;
            node.Structure.Meshes.Add(mesh);
            if (stream != null)
                node.Structure.StreamObjects.Add(stream);
            return new CCommandResultInt(mesh.itemID);
        }
    }

    public class CCommandAddLineToSceneNode : CNodeCommand
    {
        public int layerId;
        public EDT_GO_TYPE objectType = EDT_GO_TYPE.EDT_GO_LINE;
        public Vector start_pt = new Vector();
        public Vector end_pt = new Vector();
        public Color color;

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            CLine line = new CLine();
            line.itemID = node.Structure.Lines.Count;
            line.LayerID = layerId;
            line.Start = Copy(start_pt);
            line.End = Copy(end_pt);
            line.LineColor = color;
            node.Structure.Lines.Add(line);
            return new CCommandResultInt(line.itemID);
        }
    }

    public class CCommandDeleteSceneNodeItem : CNodeCommand
    {
        public int ItemType;
        public int ItemIndex;

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            CNodeStructure s = node.Structure;
            switch ((EDT_GO_TYPE)ItemType)
            {
                case EDT_GO_TYPE.EDT_GO_MESH: return Remove(s.Meshes);
                case EDT_GO_TYPE.EDT_GO_BITMAP: return Remove(s.Bitmaps);
                case EDT_GO_TYPE.EDT_GO_LINE: return Remove(s.Lines);
                case EDT_GO_TYPE.EDT_GO_TYPE_LABEL: return Remove(s.Labels);
                case EDT_GO_TYPE.EDT_GO_TYPE_POLYGON: return Remove(s.Polygons);
            }
            return new CCommandResult(false);
        }

        private CCommandResult Remove<T>(List<T> items)
        {
            if (ItemIndex < 0 || ItemIndex >= items.Count)
                return new CCommandResult(false);
            items.RemoveAt(ItemIndex);
            return new CCommandResult();
        }
    }

    public class CCommandSetVisibilityOfNodeItems : CNodeCommand
    {
        public List<CNodeItemVisibility> nodeItemsList = new List<CNodeItemVisibility>();

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            foreach (CNodeItemVisibility item in nodeItemsList)
                node.ItemVisibility[Key(item.typeOfPart, item.partIndex)] = item.visible;
            return new CCommandResult();
        }
    }

    public class CCommandSetPositionOfNodeItems : CNodeCommand
    {
        public List<CNodeItemVector> nodeItemsList = new List<CNodeItemVector>();

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            foreach (CNodeItemVector item in nodeItemsList)
                node.ItemPositions[Key(item.typeOfPart, item.partIndex)] = Copy(item.vector);
            return new CCommandResult();
        }
    }

    public class CCommandSetRotationOfNodeItems : CNodeCommand
    {
        public List<CNodeItemVector> nodeItemsList = new List<CNodeItemVector>();

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            foreach (CNodeItemVector item in nodeItemsList)
                node.ItemRotations[Key(item.typeOfPart, item.partIndex)] = Copy(item.vector);
            return new CCommandResult();
        }
    }

    public class CCommandSetScaleOfNodeItems : CNodeCommand
    {
        public List<CNodeItemVector> nodeItemsList = new List<CNodeItemVector>();

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            foreach (CNodeItemVector item in nodeItemsList)
                node.ItemScales[Key(item.typeOfPart, item.partIndex)] = Copy(item.vector);
            return new CCommandResult();
        }
    }

    public class CCommandSetItemSelectable : CNodeCommand
    {
        public EDT_GO_TYPE itemType;
        public int index;
        public bool isSelectable;

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            node.ItemSelectable[Key(itemType, index)] = isSelectable;
            return new CCommandResult();
        }
    }

    public class CCommandSetActionsOnItems : CNodeCommand
    {
        public List<CItemSetAction> ItemsActionsAllowanceList = new List<CItemSetAction>();

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            foreach (CItemSetAction item in ItemsActionsAllowanceList)
                node.ItemActions[Key(item.itemType, item.itemIndex)] = item.allowAction;
            return new CCommandResult();
        }
    }

    /// <summary>Hands back the place of the node's item (a route's point is its mesh of that index): nothing lies under it here.</summary>
    public class CCommandMoveItemOnTop : CNodeCommand
    {
        public EDT_GO_TYPE itemType;
        public int index;

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            return new CCommandResultVector(node.Structure.Meshes[index].Position);
        }
    }

    public class CCommandSetNodeBitmapSizes : CNodeCommand
    {
        public List<CBitmapSize> bitmapSizesList = new List<CBitmapSize>();

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            foreach (CBitmapSize size in bitmapSizesList)
            {
                node.BitmapSizes.Add(size);
                if (size.bitmapIndex >= 0 && size.bitmapIndex < node.Structure.Bitmaps.Count)
                {
                    node.Structure.Bitmaps[size.bitmapIndex].Width = size.width;
                    node.Structure.Bitmaps[size.bitmapIndex].Height = size.height;
                }
            }
            return new CCommandResult();
        }
    }

    public class CCommandSetMeshColor : CNodeCommand
    {
        public int meshID;
        public int a;
        public int r;
        public int g;
        public int b;

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            if (meshID < 0 || meshID >= node.Structure.Meshes.Count)
                return new CCommandResult(false);
            node.Structure.Meshes[meshID].Color = Color.FromArgb(a, r, g, b);
            return new CCommandResult();
        }
    }

    #endregion

    #region Animation

    public class CCommandSetMeshAnimation : CNodeCommand
    {
        public int meshId;
        public int startFrame;
        public int endFrame;
        public double speed;
        public bool loop;

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            MeshAnimationState animation = new MeshAnimationState();
            animation.MeshIndex = meshId;
            animation.StartFrame = startFrame;
            animation.EndFrame = endFrame;
            animation.Speed = speed;
            animation.Loop = loop;
            node.Animation = animation;
            return new CCommandResult();
        }
    }

    public class CCommandRemoveAnimators : CNodeCommand
    {
        public CCommandRemoveAnimators() { }

        public CCommandRemoveAnimators(int nodeID)
        {
            this.nodeID = nodeID;
        }

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            node.Animation = null;
            node.TransferPath = null;
            return new CCommandResult();
        }
    }

    /// <summary>Moves a node along points in the given time; the stand-in places it at the last point.</summary>
    public class CCommandNodeLinearTransfer : CNodeCommand
    {
        public int duration;
        public Vector baseRotation;
        public Vector[] transferPoints;
        public List<CNodeItemVisibility> nodeItemsList;
        public int animationStartFrame;
        public int animationEndFrame;
        public double animationSpeed;
        public bool animationLoop;

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            node.TransferPath = new List<Vector>();
            if (transferPoints != null)
                foreach (Vector p in transferPoints)
                    node.TransferPath.Add(Copy(p));
            node.TransferDuration = duration;
            if (node.TransferPath.Count > 0)
                node.Position = node.TransferPath[node.TransferPath.Count - 1].Clone();
            if (nodeItemsList != null)
                foreach (CNodeItemVisibility item in nodeItemsList)
                    node.ItemVisibility[Key(item.typeOfPart, item.partIndex)] = item.visible;
            if (animationEndFrame > animationStartFrame)
            {
                node.Animation = new MeshAnimationState();
                node.Animation.StartFrame = animationStartFrame;
                node.Animation.EndFrame = animationEndFrame;
                node.Animation.Speed = animationSpeed;
                node.Animation.Loop = animationLoop;
            }
            return new CCommandResult();
        }
    }

    public class CCommandReplanLastPathPoint : CNodeCommand
    {
        public Vector newLastPoint;

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            if (node.TransferPath == null || node.TransferPath.Count == 0)
                return new CCommandResult(false);
            node.TransferPath[node.TransferPath.Count - 1] = Copy(newLastPoint);
            node.Position = Copy(newLastPoint);
            return new CCommandResult();
        }
    }

    #endregion

    #region Lights

    public class CCommandAddLightSceneNode : CCommand
    {
        public int nodeID;
        public Vector position = new Vector();
        public Vector rotation = new Vector();
        public double radius;
        public Color color;
        public Color AmbientColorLight;
        public Color SpecularColor;
        public EnumLightType lightType;
        public double FallOff;
        public bool bCastShadow;

        /// <summary>The light node gets its ID from the control at once.</summary>
        public CCommandAddLightSceneNode(EngineLibraryControl control)
        {
            nodeID = control.Scene.NewNodeID();
        }

        protected internal override CCommandResult Execute(EngineScene scene)
        {
            SceneNodeState node = new SceneNodeState();
            node.ID = nodeID;
            node.Position = Copy(position);
            node.Rotation = Copy(rotation);
            node.Light = new LightState();
            node.Light.Type = lightType;
            node.Light.Radius = radius;
            node.Light.Color = color;
            node.Light.AmbientColor = AmbientColorLight;
            node.Light.SpecularColor = SpecularColor;
            node.Light.FallOff = FallOff;
            node.Light.CastShadow = bCastShadow;
            scene.Nodes[nodeID] = node;
            return new CCommandResultInt(nodeID);
        }
    }

    public class CCommandSetLightParameters : CNodeCommand
    {
        public EnumLightType LightType;
        public Vector Position;
        public double Radius;
        public Color Color;
        public Color AmbientColorLight;
        public Color SpecularColor;
        public bool CastShadow;

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            if (node.Light == null)
                return new CCommandResult(false);
            node.Light.Type = LightType;
            node.Light.Radius = Radius;
            node.Light.Color = Color;
            node.Light.AmbientColor = AmbientColorLight;
            node.Light.SpecularColor = SpecularColor;
            node.Light.CastShadow = CastShadow;
            if (Position != null)
                node.Position = Position.Clone();
            return new CCommandResult();
        }
    }

    #endregion

    #region Cameras and views

    public class CCommandSetCamera : CCommand
    {
        public uint cameraIndex;
        public CAMERA_TYPE cameraType;
        public Vector position = new Vector();
        public Vector target = new Vector();
        public double cameraNear;
        public double cameraFar;
        public double cameraWidth;
        public double FOV;
        public double rotationSpeed;
        public double translationSpeed;
        public double zoomSpeed;
        public double rotationX;
        public double Zoom;

        protected internal override CCommandResult Execute(EngineScene scene)
        {
            CameraState camera = new CameraState();
            camera.Index = (int)cameraIndex;
            camera.Type = cameraType;
            camera.Position = Copy(position);
            camera.Target = Copy(target);
            camera.Near = cameraNear;
            camera.Far = cameraFar;
            camera.Width = cameraWidth;
            camera.FOV = FOV;
            camera.RotationSpeed = rotationSpeed;
            camera.TranslationSpeed = translationSpeed;
            camera.ZoomSpeed = zoomSpeed;
            camera.RotationX = rotationX;
            camera.Zoom = Zoom;
            scene.Cameras[camera.Index] = camera;
            return new CCommandResult();
        }
    }

    /// <summary>
    /// Answers the position (Vect1) and target (Vect2) of a view's camera; for an ortho camera Vect2 holds
    /// the view width (X) and the target's depth (Z).
    /// </summary>
    public class CCommandGetCameraParameters : CCommand
    {
        public int cameraIndex;

        protected internal override CCommandResult Execute(EngineScene scene)
        {
            CameraState camera;
            if (!scene.Cameras.TryGetValue(cameraIndex, out camera))
                return new CCommandResult(false);
            return new CCommandResultTwoVectors(camera.Position.Clone(), camera.Ortho ? new Vector(camera.Width, 0, camera.Target.Z) : camera.Target.Clone());
        }
    }

    public class CCommandAttachNodeToCamera : CNodeCommand
    {
        public int cameraID;

        protected override CCommandResult Apply(EngineScene scene, SceneNodeState node)
        {
            node.AttachedCamera = cameraID;
            return new CCommandResult();
        }
    }

    /// <summary>Takes a picture through a camera; the stand-in renders nothing and gives a blank image.</summary>
    public class CCommandMakeSnapshot : CCommand
    {
        public int cameraIndex;
        public CAMERA_TYPE cameraType;
        public Vector position;
        public Vector target;
        public double cameraNear;
        public double cameraFar;
        public double cameraWidth;
        public double FOV;
        public int width;
        public int height;

        protected internal override CCommandResult Execute(EngineScene scene)
        {
            if (width <= 0 || height <= 0)
                return new CCommandResult(false);
            Bitmap bitmap = new Bitmap(width, height);
            using (Graphics g = Graphics.FromImage(bitmap))
                g.Clear(scene.BackgroundColor.IsEmpty ? Color.Black : scene.BackgroundColor);
            return new CCommandResultBitmapData(bitmap);
        }
    }

    public class CCommandSetSplitMode : CCommand
    {
        public bool bSetSplit;
        public bool bVertical;
        public double splitPercentage;
        public int splitterThickness;
        public bool bIgnoreDoubleClick;

        protected internal override CCommandResult Execute(EngineScene scene)
        {
            scene.SplitMode = bSetSplit;
            scene.SplitVertical = bVertical;
            scene.SplitPercentage = splitPercentage;
            if (splitterThickness > 0)
                scene.SplitterThickness = splitterThickness;
            scene.IgnoreDoubleClick = bIgnoreDoubleClick;
            scene.ViewRects.Clear();
            // The second view opens with a copy of the first view's camera until one is set for it.
            CameraState first;
            if (bSetSplit && !scene.Cameras.ContainsKey(1) && scene.Cameras.TryGetValue(0, out first))
            {
                CameraState second = (CameraState)first.MemberwiseCopy();
                second.Index = 1;
                second.Position = first.Position.Clone();
                second.Target = first.Target.Clone();
                scene.Cameras[1] = second;
            }
            return new CCommandResult();
        }
    }

    public class CCommandSetMultiviewMode : CCommand
    {
        public int splitterThickness;
        public List<CFractionRectangle> viewFractionRects = new List<CFractionRectangle>();

        protected internal override CCommandResult Execute(EngineScene scene)
        {
            scene.SplitMode = false;
            scene.SplitterThickness = splitterThickness;
            scene.ViewRects.Clear();
            if (viewFractionRects != null)
                scene.ViewRects.AddRange(viewFractionRects);
            return new CCommandResult();
        }
    }

    public class CCommandSetEventResponseMode : CCommand
    {
        public bool bEventResponseMode;

        protected internal override CCommandResult Execute(EngineScene scene)
        {
            scene.EventResponseMode = bEventResponseMode;
            return new CCommandResult();
        }
    }

    public class CCommandSetAllowKeyModeSwitching : CCommand
    {
        public bool bAllowKeyModeSwitching;

        protected internal override CCommandResult Execute(EngineScene scene)
        {
            scene.AllowKeyModeSwitching = bAllowKeyModeSwitching;
            return new CCommandResult();
        }
    }

    #endregion
}
