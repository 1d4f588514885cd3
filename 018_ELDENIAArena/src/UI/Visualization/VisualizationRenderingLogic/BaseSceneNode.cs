/*
 * Keeps a local description of one scene node (meshes, lines, polygons, their stream objects,
 * relations and item visibility lists) and turns each request into an engine command queued on a
 * Batch. Most operations come in pairs: one queues onto a caller's batch so several changes run
 * together, and a convenience form takes Batch.Instance and runs it at once, usually through
 * DoBatch. Geometry added with AddMesh, AddPolygon and AddLine before creation is gathered in
 * m_nodeStructure and sent as a copy by CreateNode. AddMeshElement, AddLineElement and
 * RemoveElement instead queue per-item commands for a node that already exists. Position, rotation
 * and scale setters keep local copies in step and show the node again if HideNode had hidden it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.IO;
using System.Drawing;

using ELDENIA.Arena3D.Design;
using ELDENIA.DataStore.Engine;
using ELDENIA.DataStore.Common;
using ELDENIA.ADK.UI;

using EngineLibrary;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

using ELDENIA.Arena.UI.Visualization.StreamConversions;

namespace ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic
{
    #region BaseSceneNode

    public class BaseSceneNode
    {

        /// <summary>
        /// Sentinel for a node that has no engine ID yet; ReplaceIdsInRelations swaps it for the
        /// real ID once one is known.
        /// </summary>
        protected const int NotInitializeID = -1;

        /// <summary>
        /// Stays -1 until CreateNode reads an ID from the add-node command, so commands queued
        /// before that carry -1 as their node ID.
        /// </summary>
        protected int m_nodeID = NotInitializeID;
        protected string m_name;

        /// <summary>
        /// Local mirrors of the transform, updated when a setter queues a command rather than when
        /// the batch runs, so getters report the last requested value.
        /// </summary>
        protected Vector m_position = new Vector();
        protected Vector m_rotation = new Vector();
        protected Vector m_scale = new Vector();

        /// <summary>
        /// Items gathered here before creation; an item's index in its list is the index used later
        /// in per-item commands.
        /// </summary>
        protected CNodeStructure m_nodeStructure;
        protected List<CNodeItemVisibility> m_nodeItemsVisibility;
        protected List<CRelation> m_relations;

        /// <summary>
        /// Pairs of item index and item type for items that SetEditStateVisibility shows in edit
        /// mode and hides in simulation mode.
        /// </summary>
        protected List<StructSceneNodeItem> m_editStateVisibleItems;

        protected double m_lastSpeed;
        /// <summary>
        /// Set by HideNode and HideNodeAfterMilliseconds and cleared by UnHide, so a transform
        /// change or animation shows a hidden node again exactly once.
        /// </summary>
        protected bool m_isHide;

        /// <summary>
        /// Creates every item list up front so the Add methods can append before Create is called;
        /// nothing is sent to the engine here.
        /// </summary>
        public BaseSceneNode(Batch batch, string name)
        {

            m_name = name;
            m_nodeStructure = new CNodeStructure();
            m_nodeStructure.Bitmaps = new List<CBitmap>();
            m_nodeStructure.Meshes = new List<CMesh>();
            m_nodeStructure.Lines = new List<CLine>();
            m_nodeStructure.Labels = new List<CLabel>();
            m_nodeStructure.Polygons = new List<CPolygon>();
            m_nodeStructure.StreamObjects = new List<CStreamObject>();

            m_relations = new List<CRelation>();
            m_nodeItemsVisibility = new List<CNodeItemVisibility>();
            m_editStateVisibleItems = new List<StructSceneNodeItem>();

        }

        /// <summary>
        /// Empty hook that subclasses override to build their items from scene elements.
        /// </summary>
        public virtual void Init(ISceneElement[] elements)
        {

        }


        /// <summary>
        /// Queues the delete on the shared batch instance and runs it straight away.
        /// </summary>
        public void Delete()
        {


            Batch batch = Batch.Instance;

            this.Delete(batch);

            DoBatch(batch);

        }


        /// <summary>
        /// Uses the current m_nodeID, so a node that was never created sends -1.
        /// </summary>
        public virtual void Delete(Batch batch)
        {
            CCommandDeleteSceneNode commandDelete = new CCommandDeleteSceneNode();
            commandDelete.nodeID = this.m_nodeID;

            batch.AddCommand(this, commandDelete);
        }

        /// <summary>
        /// Places the mesh at the origin with unit scale; rotation is the zero position plus (0, 0,
        /// 180), so it ends up as (0, 0, 180).
        /// </summary>
        protected int AddMesh(ResourceFile file, bool isOnlyEditStateVisible)
        {
            Vector position = new Vector();

            position.X = 0;
            position.Y = 0;
            position.Z = 0;

            Vector scale = new Vector();
            scale.X = 1;
            scale.Y = 1;
            scale.Z = 1;

            // The same zero vector serves as the position and as the base of the rotation.
            return AddMesh(file, position, position + new Vector(0, 0, 180), scale, isOnlyEditStateVisible);
        }


        /// <summary>
        /// Adds 180 degrees around Z to the element's rotation, so a mesh at (0, 0, 90) is sent
        /// with (0, 0, 270); the scalar scale is cast to double and then to Vector.
        /// </summary>
        protected int AddMesh(Mesh meshElem, bool isOnlyEditStateVisible)
        {
            return AddMesh(meshElem.ResourceFile, meshElem.Position,
                meshElem.Rotation + new Vector(0, 0, 180),
                (Vector)(double)meshElem.Scale, isOnlyEditStateVisible);
        }

        /// <summary>
        /// Returns -1 for a null file without touching the node; otherwise returns the new mesh's
        /// index in the local mesh list.
        /// </summary>
        protected int AddMesh(ResourceFile file, Vector position, Vector rotation, Vector scale, bool isOnlyEditStateVisible)
        {
            if (file == null)
                return -1;

            CStreamObject streamObject = new CStreamObject();
            streamObject.FileName = file.Name;
            var stream = file.ResourceStream;
            // An in-memory resource stream is used as is, and each dependency becomes a child
            // stream object carrying its own name and stream.
            if (stream != null)
            {
                streamObject.StreamData = stream;
                if (file.Dependencies.Count > 0)
                {
                    streamObject.Resources = new List<CStreamObject>();
                    CStreamObject streamObj;
                    foreach (ResourceFile dependency in file.Dependencies)
                    {
                        streamObj = new CStreamObject();
                        streamObj.FileName = dependency.Name;
                        streamObj.StreamData = dependency.ResourceStream;
                        streamObject.Resources.Add(streamObj);
                    }
                }
            }
            else
            {
                // With no resource stream the file name is opened as a path; if it is missing the
                // error is reported and StreamData stays null, but the mesh is still added below.
                try
                {
                    streamObject.StreamData = new FileStream(file.Name, FileMode.Open, FileAccess.Read);
                }
                catch (FileNotFoundException ex)
                {
                    ELDENIA.ADK.UI.CReports.ReportError(ex);
                }
            }

            return AddMesh(streamObject, position, rotation, scale, isOnlyEditStateVisible);
        }

        /// <summary>
        /// Unlike the ResourceFile overload, the zero position is also passed as the rotation, so
        /// no 180 degree Z offset is applied here.
        /// </summary>
        protected int AddMesh(CStreamObject streamObject, bool isOnlyEditStateVisible)
        {
            Vector position = new Vector();

            position.X = 0;
            position.Y = 0;
            position.Z = 0;

            Vector scale = new Vector();
            scale.X = 1;
            scale.Y = 1;
            scale.Z = 1;


            return AddMesh(streamObject, position, position, scale, isOnlyEditStateVisible);
        }


        /// <summary>
        /// Forwards with Color.FromArgb(0, 0, 0, 0), a black with alpha 0, as the default colour.
        /// </summary>
        protected int AddMesh(CStreamObject streamObject, Vector position, Vector rotation, Vector scale, bool isOnlyEditStateVisible = false, bool ignoreInBoundingBox = false)
        {
            return AddMesh(streamObject, position, rotation, scale, Color.FromArgb(0, 0, 0, 0), isOnlyEditStateVisible, ignoreInBoundingBox);
        }


        /// <summary>
        /// Appends a mesh entry and returns its index, which is also written as itemID; with two
        /// meshes already present, itemID is 2 and 2 is returned.
        /// </summary>
        protected int AddMesh(CStreamObject streamObject, Vector position, Vector rotation, Vector scale, Color color, bool isOnlyEditStateVisible, bool ignoreInBoundingBox = false)
        {

            CMesh mesh = new CMesh();

            mesh.LayerID = 0;
            mesh.itemID = this.m_nodeStructure.Meshes.Count;
            mesh.visible = true;

            mesh.FileName = streamObject.FileName;

            mesh.Position = position;
            mesh.Rotation = rotation;
            mesh.Scale = scale;
            mesh.Color = color;
            mesh.IsIgnoredInBb = ignoreInBoundingBox;

            this.m_nodeStructure.Meshes.Add(mesh);

            // Stream objects are shared by file name: a second mesh with the same FileName reuses
            // the stored object, and the stream object passed in this time is not kept.
            var obj = m_nodeStructure.StreamObjects.Find(item => item.FileName == streamObject.FileName);
            if (obj == null)
            {
                this.m_nodeStructure.StreamObjects.Add(streamObject);
            }

            // Records the mesh's list index so edit-mode switching can toggle just this item.
            if (isOnlyEditStateVisible)
            {
                this.m_editStateVisibleItems.Add( new StructSceneNodeItem(this.m_nodeStructure.Meshes.Count - 1, EDT_GO_TYPE.EDT_GO_TYPE_MESH) );
            }

            return this.m_nodeStructure.Meshes.Count - 1;
        }


        /// <summary>
        /// Reads exactly the first four entries of position and tCoords as the quad's corners, so
        /// either array needs at least four entries or indexing throws.
        /// </summary>
        protected int AddPolygon(Stream inStream, ResourceFile file, Vector[] position, Vector[] tCoords, bool transparent = false)
        {
            // A null file adds nothing and returns -1.
            if (file == null)
                return -1;

            CPolygon polygon = new CPolygon();
            polygon.Position = new Vector(0.0, 0.0, 0.0);
            polygon.itemID = this.m_nodeStructure.Polygons.Count;

            polygon.PolygonPoints = new List<CPolygonPoint>();
            CPolygonPoint point;
            for (int i = 0; i < 4; ++i)
            {
                point = new CPolygonPoint();
                point.Position = position[i];
                point.TCoord = tCoords[i];
                polygon.PolygonPoints.Add(point);
            }

            CStreamObject streamObject = new CStreamObject();
            streamObject.FileName = file.Name;
            polygon.FileName = file.Name;
            Stream stream = inStream;            

            polygon.LayerID = 0;
            polygon.Transparent = transparent;
            polygon.visible = true;

            // The polygon and its stream object are added only once a stream is available; if
            // opening the file throws FileNotFoundException the error is reported and the polygon
            // is left out.
            try
            {
                if (stream != null)
                {
                    streamObject.StreamData = stream;
                }
                else
                {
                    streamObject.StreamData = new FileStream(file.Name, FileMode.Open, FileAccess.Read);
                }

                this.m_nodeStructure.Polygons.Add(polygon);
                // Same file-name sharing of stream objects as for meshes.
                if (this.m_nodeStructure.StreamObjects.Find(item => item.FileName == streamObject.FileName) == null)
                {
                    this.m_nodeStructure.StreamObjects.Add(streamObject);
                }
            }
            catch (FileNotFoundException ex)
            {
                ELDENIA.ADK.UI.CReports.ReportError(ex);
            }
            return 0;
        }

        /// <summary>
        /// Virtual entry point, so subclasses can queue extra commands around CreateNode.
        /// </summary>
        [RLMethod()]
        public virtual void Create(Batch batch)
        {
            this.CreateNode(batch);
        }

        /// <summary>
        /// Runs the whole creation on the shared batch and returns the node ID that CreateNode
        /// assigned.
        /// </summary>
        [RLMethod()]
        public int Create()
        {

            Batch batch = Batch.Instance;

            this.Create(batch);

            return DoBatch(batch);

        }

        /// <summary>
        /// The ID is taken from the command as soon as it is constructed, before the batch runs, so
        /// commands queued after this in the same batch already address the new node.
        /// </summary>
        [RLMethod()]
        public void CreateNode(Batch batch)
        {
            var createCommand = new EngineLibrary.CCommandAddSceneNode(batch.EngineControl);
            this.ID = createCommand.nodeID;
            // Sends a copy of the item lists, so items added to this node later do not change the
            // queued command.
            createCommand.nodeStructure = CloneNodestructure(this.m_nodeStructure);
            createCommand.position = m_position;
            createCommand.rotation = m_rotation;
            createCommand.scale = m_scale;
            // Flags depend on the runtime type: any LightNode does not extend the grid,
            // AnimatedMeshNode is multi-scale and StaticNode is background; subclasses of these
            // match too.
            createCommand.bExtendsGrid = !(this is LightNode);
            createCommand.bMultiScale = this is AnimatedMeshNode;
            createCommand.bIsBackground = this is StaticNode;
            batch.AddCommand(this, createCommand);
        }

        public int Create(SceneNode node)
        {
            Batch batch = Batch.Instance;

            this.Create(batch, node);

            return DoBatch(batch);
        }

        /// <summary>
        /// Overwrites name and transform from the scene node before calling the virtual Create, so
        /// an overriding Create sees the new values.
        /// </summary>
        public void Create(Batch batch, SceneNode node)
        {
            this.m_name = node.Name;
            this.m_position = node.Position;
            this.m_rotation = node.Rotation;
            this.m_scale = (Vector)(double)node.Scale;

            this.Create(batch);
        }

        /// <summary>
        /// Queues position then rotation; each setter may queue an unhide, and only the first one
        /// does.
        /// </summary>
        public void SetPosRot(Batch batch, SceneElement elem)
        {
            this.SetPosition(batch, elem.Position);
            this.SetRotation(batch, elem.Rotation);
        }

        public void SetPosRot(SceneElement elem)
        {
            Batch batch = Batch.Instance;
            this.SetPosRot(batch, elem);
            DoBatch(batch);
        }

        /// <summary>
        /// Virtual so subclasses can adjust how a scene node's transform is applied; the scalar
        /// scale is converted the same way as in Create.
        /// </summary>
        public virtual void SetPosRotScale(Batch batch, SceneNode node)
        {
            this.SetPosition(batch, node.Position);
            this.SetRotation(batch, node.Rotation);
            this.SetScale(batch, (Vector)(double)node.Scale);
        }

        public virtual void SetPosRotScale(SceneNode node)
        {
            Batch batch = Batch.Instance;
            this.SetPosRotScale(batch, node);
            DoBatch(batch);
        }

        /// <summary>
        /// backNotification is passed to the command unchanged; the local position is updated at
        /// queue time.
        /// </summary>
        [RLMethod()]
        public virtual void SetPosition(Batch batch, Vector position, bool backNotification = false)
        {
            CCommandSetNodePosition command = new CCommandSetNodePosition();
            command.nodeID = this.m_nodeID;
            command.position = position;
            command.EnabledBackNotification = backNotification;
            this.m_position = position;
            batch.AddCommand(this, command);
            
            // Queued after the move, so a hidden node reappears at its new position within the
            // same batch.
            this.UnHide(batch);
        }

        public virtual Vector GetPosition()
        {
            return m_position;
        }

        public virtual Vector GetRotation()
        {
            return m_rotation;
        }

        [RLMethod()]
        public void SetPosition(Vector position, bool backNotification = false)
        {
            Batch batch = Batch.Instance;
            this.SetPosition(batch, position, backNotification);
            DoBatch(batch);
        }

        /// <summary>
        /// Same pattern as SetPosition: local copy updated, command queued, node unhidden if
        /// needed.
        /// </summary>
        [RLMethod()]
        public virtual void SetRotation(Batch batch, Vector rotation)
        {
            CCommandSetNodeRotation command = new CCommandSetNodeRotation();
            command.nodeID = this.m_nodeID;
            command.rotation = rotation;
            this.m_rotation = rotation;
            batch.AddCommand(this, command);

            this.UnHide(batch);
        }
        
        [RLMethod()]
        public void SetRotation(Vector rotation)
        {
            Batch batch = Batch.Instance;
            this.SetRotation(batch, rotation);
            DoBatch(batch);
        }

        /// <summary>
        /// Same pattern as SetPosition: local copy updated, command queued, node unhidden if
        /// needed.
        /// </summary>
        [RLMethod()]
        public virtual void SetScale(Batch batch, Vector scale)
        {
            CCommandSetNodeScale command = new CCommandSetNodeScale();
            command.nodeID = this.m_nodeID;
            command.scale = scale;
            this.m_scale = scale;
            batch.AddCommand(this, command);

            this.UnHide(batch);
        }


        [RLMethod()]
        public void SetScale(Vector scale)
        {
            Batch batch = Batch.Instance;
            this.SetScale(batch, scale);
            DoBatch(batch);
        }

        /// <summary>
        /// Only queues the command; selection state is not kept locally.
        /// </summary>
        [RLMethod()]
        public virtual void SetSelected(Batch batch, bool flag)
        {
            CCommandSetNodeSelection command = new CCommandSetNodeSelection();
            command.nodeID = this.m_nodeID;
            command.select = flag;

            batch.AddCommand(this, command);
        }

        [RLMethod()]
        public virtual void SetSelected(bool flag)
        {
            Batch batch = Batch.Instance;
            this.SetSelected(batch, flag);
            DoBatch(batch);
        }

        /// <summary>
        /// Shows the node only when the hidden flag is set, so repeated transform calls queue at
        /// most one visibility command.
        /// </summary>
        protected void UnHide(Batch batch)
        {
            if (m_isHide == true) 
            {
                this.SetVisible(batch, true);
                m_isHide = false;
            }

        }
        /// <summary>
        /// The unhide is queued before the transfer, so a hidden node is visible when the movement
        /// starts.
        /// </summary>
        public void CreateLineTransferAnimation(Batch batch, int duration, Vector[] transferPoints, bool setItemVisibility = false)
        {

            this.UnHide(batch);

            CCommandNodeLinearTransfer command = new CCommandNodeLinearTransfer();
            command.nodeID = this.m_nodeID;
            command.duration = duration;
            // The base rotation is fixed at (0, 0, -90) for every transfer.
            command.baseRotation = new Vector(0, 0, -90.0);
            command.transferPoints = transferPoints;
            // Sends a copy of the visibility list built with AddVisibilityNodeItem, so later edits
            // to the list do not change the queued command.
            if (setItemVisibility)
                command.nodeItemsList = CloneNodeItemVisibilityList(m_nodeItemsVisibility);

            // The local position jumps to the final transfer point at once; an empty point array
            // throws here before anything is queued.
            this.m_position = transferPoints[transferPoints.Length - 1];

            batch.AddCommand(this, command);
        }

        [RLMethod()]
        public void CreateLineTransferAnimation(int duration, Vector[] transferPoints, bool setItemVisibility = false)
        {
            Batch batch = Batch.Instance;
            this.CreateLineTransferAnimation(batch, duration, transferPoints, setItemVisibility);
            DoBatch(batch);
        }

        /// <summary>
        /// Always runs on the shared batch immediately; m_position is not changed to the new last
        /// point.
        /// </summary>
        public void ReplanLastAnimationPoint(Vector point)
        {
            Batch batch = Batch.Instance;

            CCommandReplanLastPathPoint command = new CCommandReplanLastPathPoint();
            command.nodeID = this.m_nodeID;
            command.newLastPoint = point;

            batch.AddCommand(this, command);
            this.UnHide(batch);

            batch.Run();
        }

        /// <summary>
        /// Sets engine visibility only; m_isHide is not changed, so it can disagree with what
        /// HideNode and UnHide track.
        /// </summary>
        [RLMethod()]
        public void SetVisible(Batch batch, bool flag)
        {
            CCommandSetNodeVisibility command = new CCommandSetNodeVisibility();

            command.nodeID = this.m_nodeID;
            command.visible = flag;

            batch.AddCommand(this, command);
        }

        /// <summary>
        /// The list built by ClearVisibilityNodeItemList and AddVisibilityNodeItem is sent only by
        /// SetVisibleNodeItems or CreateLineTransferAnimation.
        /// </summary>
        public void ClearVisibilityNodeItemList()
        {
            m_nodeItemsVisibility.Clear();
        }

        /// <summary>
        /// Entries are appended as given; duplicate type and index pairs are not merged and are all
        /// sent.
        /// </summary>
        public void AddVisibilityNodeItem(EDT_GO_TYPE nodeItemType, int index, bool flag)
        {
            CNodeItemVisibility item = new CNodeItemVisibility();
            item.partIndex = index;
            item.typeOfPart = nodeItemType;
            item.visible = flag;

            m_nodeItemsVisibility.Add(item);
        }

        public void SetVisibleNodeItems(Batch batch)
        {
            CCommandSetVisibilityOfNodeItems command = new CCommandSetVisibilityOfNodeItems();

            command.nodeID = this.m_nodeID;
            command.nodeItemsList = CloneNodeItemVisibilityList(this.m_nodeItemsVisibility);

            batch.AddCommand(this, command);
        }

        /// <summary>
        /// Sends a single-item visibility change without touching the stored visibility list.
        /// </summary>
        public void SetVisible(Batch batch, EDT_GO_TYPE nodeItemType, int index, bool flag)
        {

            CNodeItemVisibility item = new CNodeItemVisibility();
            item.partIndex = index;
            item.typeOfPart = nodeItemType;
            item.visible = flag;

            CCommandSetVisibilityOfNodeItems command = new CCommandSetVisibilityOfNodeItems();

            command.nodeID = this.m_nodeID;
            command.nodeItemsList = new List<CNodeItemVisibility>();
            command.nodeItemsList.Add(item);

            batch.AddCommand(this, command);
        }

        /// <summary>
        /// Queues nothing when no item was marked edit-only; otherwise one command sets all such
        /// items to the same flag.
        /// </summary>
        public virtual void SetEditStateVisibility(Batch batch, bool flag)
        {

            if (this.m_editStateVisibleItems.Count == 0)
                return;

            CCommandSetVisibilityOfNodeItems command = new CCommandSetVisibilityOfNodeItems();

            command.nodeID = this.m_nodeID;
            command.nodeItemsList = new List<CNodeItemVisibility>();

            foreach (StructSceneNodeItem item_ in this.m_editStateVisibleItems)
            {
                CNodeItemVisibility item = new CNodeItemVisibility();

                item.partIndex = item_.index;
                item.typeOfPart = item_.nodeItemType;
                item.visible = flag;

                command.nodeItemsList.Add(item);
            }

            batch.AddCommand(this, command);
        }


        [RLMethod()]
        public void SetVisible(bool flag)
        {
            Batch batch = Batch.Instance;
            this.SetVisible(batch, flag);
            DoBatch(batch);
        }

        public void SetLock(Batch batch, bool flag)
        {
            CCommandSetNodeLock command = new CCommandSetNodeLock();

            command.nodeID = this.m_nodeID;
            command.isLocked = flag;

            batch.AddCommand(this, command);
        }

        public void SetLock(bool flag)
        {
            Batch batch = Batch.Instance;
            this.SetLock(batch, flag);
            DoBatch(batch);
        }

        /// <summary>
        /// Convenience form that runs the colour change at once on the shared batch.
        /// </summary>
        public void SetMeshColor(int meshIndex, Color color)
        {
            Batch batch = Batch.Instance;
            this.SetMeshColor(batch, meshIndex, color);
            DoBatch(batch);
        }

        /// <summary>
        /// The colour is split into its alpha, red, green and blue bytes for the command.
        /// </summary>
        public virtual void SetMeshColor(Batch batch, int meshIndex, Color color)
        {
            CCommandSetMeshColor command = new CCommandSetMeshColor();

            command.nodeID = this.m_nodeID;
            command.meshID = meshIndex;
            command.a = color.A;
            command.r = color.R;
            command.g = color.G;
            command.b = color.B;

            batch.AddCommand(this, command);
        }

        /// <summary>
        /// Edit mode shows edit-only items and deselects the node, both in the caller's batch.
        /// </summary>
        public void SwitchToEditMode(Batch batch)
        {
			this.SetEditStateVisibility(batch, true);
			this.SetSelected(batch, false);
        }

        /// <summary>
        /// Hides edit-only items in the caller's batch; the deselect goes through the convenience
        /// overload, which runs the shared batch.
        /// </summary>
        public void SwitchToSimMode(Batch batch)
        {
            this.SetEditStateVisibility(batch, false);
            this.SetSelected(false);
        }

        /// <summary>
        /// Set by CreateNode; used by later commands as their target node.
        /// </summary>
        public int ID
        {
            get {
                return this.m_nodeID;
            }
            set
            {
                this.m_nodeID = value;
            }
        }

        public int GetID()
        {
            return this.m_nodeID;
        }

        /// <summary>
        /// Sends one size entry for the bitmap at the given index.
        /// </summary>
        public void SetBitmapSize(Batch batch, int index, double width, double height)
        {
            CBitmapSize item = new CBitmapSize();

            item.bitmapIndex = index;
            item.height = height;
            item.width = width;

            CCommandSetNodeBitmapSizes command = new CCommandSetNodeBitmapSizes();

            command.bitmapSizesList = new List<CBitmapSize>();
            command.bitmapSizesList.Add(item);
            command.nodeID = this.m_nodeID;

            batch.AddCommand(this, command);
        }

        public void SetBitmapSize(int index, double width, double height)
        {
            Batch batch = Batch.Instance;
            this.SetBitmapSize(batch, index, width, height);
            DoBatch(batch);
        }

        /// <summary>
        /// Applies to the bitmap at index 0 and runs at once.
        /// </summary>
        [RLMethod()]
        public void SetBitmapSize(double width, double height)
        {
            this.SetBitmapSize(0, width, height);
        }

        #region Drawing Methods

        /// <summary>
        /// Builds the line from separate coordinates and appends it to the local list; it is sent
        /// only with the node structure at creation.
        /// </summary>
        [RLMethod()]
        public void AddLine(double x1, double y1, double z1, double x2, double y2, double z2, Color color, bool isOnlyEditStateVisible)
        {

            Vector p1 = new Vector();
            p1.X = x1;
            p1.Y = y1;
            p1.Z = z1;

            Vector p2 = new Vector();
            p2.X = x2;
            p2.Y = y2;
            p2.Z = z2;

            CLine line = new CLine();
            line.LayerID = 0;
            line.Start = p1;
            line.End = p2;
            line.visible = true;
            line.LineColor = color;

            this.m_nodeStructure.Lines.Add(line);

            if (isOnlyEditStateVisible)
            {
                // The edit-only record uses the line's position in the local list.
                this.m_editStateVisibleItems.Add(new StructSceneNodeItem(this.m_nodeStructure.Lines.Count - 1, EDT_GO_TYPE.EDT_GO_TYPE_LINE));
            }
        }

        /// <summary>
        /// Same as the coordinate overload, but itemID is set to the line's index in the list.
        /// </summary>
        public void AddLine(Vector p1, Vector p2, Color color, bool isOnlyEditStateVisible)
        {
            CLine line = new CLine();
            line.LayerID = 0;
            line.itemID = this.m_nodeStructure.Lines.Count;
            line.Start = p1;
            line.End = p2;
            line.visible = true;
            line.LineColor = color;

            this.m_nodeStructure.Lines.Add(line);

            if (isOnlyEditStateVisible)
            {
                this.m_editStateVisibleItems.Add(new StructSceneNodeItem(this.m_nodeStructure.Lines.Count - 1, EDT_GO_TYPE.EDT_GO_TYPE_LINE));
            }

        }

        /// <summary>
        /// Queues the mesh for an existing node using the current local mesh count as its index,
        /// then appends an empty CMesh placeholder so the next call gets the next index; with three
        /// meshes, this mesh is 3 and 3 is returned.
        /// </summary>
        public int AddMeshElement(Batch batch, CStreamObject streamObject, Vector position, Vector rotation, Vector scale, Color color, bool isOnlyEditStateVisible)
        {
            CCommandAddMeshToSceneNode command = new CCommandAddMeshToSceneNode();
            command.layerId = 0;
            command.objectIndex = this.m_nodeStructure.Meshes.Count;
            command.nodeID = this.ID;
            command.fileName = streamObject.FileName;
            command.stream = streamObject;
            command.position = position;
            command.rotation = rotation;
            command.scale = scale;
            command.color = color;
            batch.AddCommand(this, command);

            this.m_nodeStructure.Meshes.Add(new CMesh());

            if (isOnlyEditStateVisible)
            {
                this.m_editStateVisibleItems.Add(new StructSceneNodeItem(this.m_nodeStructure.Meshes.Count - 1, EDT_GO_TYPE.EDT_GO_TYPE_MESH));
            }

            return this.m_nodeStructure.Meshes.Count - 1;
        }


        /// <summary>
        /// Returns -1 for a null file; when the resource has no in-memory stream nothing is queued
        /// and 0 is returned.
        /// </summary>
        public int AddMeshElement(Batch batch, ResourceFile file, Vector position, Vector rotation, Vector scale, Color color, bool isOnlyEditStateVisible)
        {
            if (file == null)
                return -1;

            CStreamObject streamObject = new CStreamObject();
            streamObject.FileName = file.Name;
            var stream = file.ResourceStream;
            if (stream != null)
            {
                streamObject.StreamData = stream;
                return this.AddMeshElement(batch, streamObject, position, rotation, scale, color, isOnlyEditStateVisible);
            }

            return 0;
        }


        /// <summary>
        /// Runs the add straight away on the shared batch and returns the index chosen by the batch
        /// overload.
        /// </summary>
        public int AddMeshElement(CStreamObject streamObject, Vector position, Vector rotation, Vector scale, Color color, bool isOnlyEditStateVisible)
        {
            Batch batch = Batch.Instance;
            int res = this.AddMeshElement(batch, streamObject, position, rotation, scale, color, isOnlyEditStateVisible);
            batch.Run();

            return res;
        }


        /// <summary>
        /// Returns -1 when the path does not exist; otherwise the file is opened and its stream
        /// handed to the engine command.
        /// </summary>
        public int AddMeshElement(string fileName, Vector position, Vector rotation, Vector scale, Color color, bool isOnlyEditStateVisible)
        {
            if (!File.Exists(fileName))
            {
                return -1;
            }

            CStreamObject streamObject = new CStreamObject();
            streamObject.FileName = fileName;
            streamObject.StreamData = new FileStream(fileName, FileMode.Open, FileAccess.Read);

            return this.AddMeshElement(streamObject, position, rotation, scale, color, isOnlyEditStateVisible);
        }

        /// <summary>
        /// The delete command is always queued; local bookkeeping then depends on the item type.
        /// </summary>
        public void RemoveElement(Batch batch, EDT_GO_TYPE nodeItemType, int index)
        {
            CCommandDeleteSceneNodeItem command = new CCommandDeleteSceneNodeItem();
            command.nodeID = this.ID;
            command.ItemIndex = index;
            command.ItemType = (int)nodeItemType;
            batch.AddCommand(this, command);

            switch (nodeItemType)
            {
                // Image and label removals change no local lists.
                case EDT_GO_TYPE.EDT_GO_TYPE_IMAGE:
                case EDT_GO_TYPE.EDT_GO_TYPE_LABEL:
                    return;

                case EDT_GO_TYPE.EDT_GO_TYPE_MESH:
                    // The local mesh list shrinks by one from its end, which lowers the index that
                    // AddMeshElement will assign next.
                    if (this.m_nodeStructure.Meshes.Count > 0)
                    {
                        CMesh toRemove = this.m_nodeStructure.Meshes[this.m_nodeStructure.Meshes.Count - 1];
                        if (toRemove != null)
                        {
                            this.m_nodeStructure.Meshes.Remove(toRemove);
                        }
                    }
                    // Removes the matching edit-only record, matched by value on index and type,
                    // so edit-mode switching no longer targets this mesh.
                    StructSceneNodeItem elemToRemove = new StructSceneNodeItem(index, EDT_GO_TYPE.EDT_GO_TYPE_MESH);
                    if (this.m_editStateVisibleItems.Contains(elemToRemove))
                    {
                        this.m_editStateVisibleItems.Remove(elemToRemove);
                    }
                    break;


            }
        }

        /// <summary>
        /// Runs the removal immediately on the shared batch.
        /// </summary>
        public void RemoveElement(EDT_GO_TYPE nodeItemType, int index)
        {
            Batch batch = Batch.Instance;
            this.RemoveElement(batch, nodeItemType, index);
            batch.Run();
        }


        /// <summary>
        /// Runs at once on the shared batch; the index is supplied by the caller and only used for
        /// the edit-only record, and the local line list is not appended.
        /// </summary>
        public void AddLineElement(Vector start_point, Vector end_point, Color color, int index, bool isOnlyEditStateVisible)
        {
            Batch batch = Batch.Instance;

            CCommandAddLineToSceneNode command = new CCommandAddLineToSceneNode();
            command.layerId = 0;
            command.nodeID = this.ID;
            command.start_pt = start_point;
            command.end_pt = end_point;
            command.color = color;
            batch.AddCommand(this, command);

            batch.Run();

            if (isOnlyEditStateVisible)
            {
                this.m_editStateVisibleItems.Add(new StructSceneNodeItem(index, EDT_GO_TYPE.EDT_GO_TYPE_LINE));
            }

        }

        /// <summary>
        /// Sends a one-entry list moving a single item of the node; the item is addressed by type
        /// and index.
        /// </summary>
        public virtual void SetElementPosition(Batch batch, EDT_GO_TYPE nodeItemType, int index, Vector position)
        {

            CCommandSetPositionOfNodeItems command = new CCommandSetPositionOfNodeItems();
            command.nodeID = m_nodeID;

            CNodeItemVector itemVector = new CNodeItemVector();
            itemVector.typeOfPart = nodeItemType;
            itemVector.partIndex = index;
            itemVector.vector = position;

            command.nodeItemsList.Add(itemVector);

            batch.AddCommand(this, command);
        }

        public virtual void SetElementPosition(EDT_GO_TYPE nodeItemType, int index, Vector position)
        {
            Batch batch = Batch.Instance;
            this.SetElementPosition(batch, nodeItemType, index, position);
            DoBatch(batch);
        }

        /// <summary>
        /// Same shape as SetElementPosition, carrying a rotation vector.
        /// </summary>
        public virtual void SetElementRotation(Batch batch, EDT_GO_TYPE nodeItemType, int index, Vector rotation)
        {
            CCommandSetRotationOfNodeItems command = new CCommandSetRotationOfNodeItems();
            command.nodeID = m_nodeID;

            CNodeItemVector itemVector = new CNodeItemVector();
            itemVector.typeOfPart = nodeItemType;
            itemVector.partIndex = index;
            itemVector.vector = rotation;

            command.nodeItemsList.Add(itemVector);

            batch.AddCommand(this, command);
        }


        public virtual void SetElementRotation(EDT_GO_TYPE nodeItemType, int index, Vector rotation)
        {
            Batch batch = Batch.Instance;
            this.SetElementRotation(batch, nodeItemType, index, rotation);
            DoBatch(batch);
        }


        /// <summary>
        /// Same shape as SetElementPosition, carrying a scale vector.
        /// </summary>
        public virtual void SetElementScale(Batch batch, EDT_GO_TYPE nodeItemType, int index, Vector scale)
        {
            CCommandSetScaleOfNodeItems command = new CCommandSetScaleOfNodeItems();
            command.nodeID = m_nodeID;

            CNodeItemVector itemVector = new CNodeItemVector();
            itemVector.typeOfPart = nodeItemType;
            itemVector.partIndex = index;
            itemVector.vector = scale;

            command.nodeItemsList.Add(itemVector);

            batch.AddCommand(this, command);
        }

        public virtual void SetElementScale(EDT_GO_TYPE nodeItemType, int index, Vector scale)
        {
            Batch batch = Batch.Instance;
            this.SetElementScale(batch, nodeItemType, index, scale);
            DoBatch(batch);
        }

        #endregion


        public void SetParent(int parentID)
        {
            Batch batch = Batch.Instance;
            this.SetParent(batch, parentID);
            DoBatch(batch);
        }

        /// <summary>
        /// Queues the parent link; nothing is stored locally.
        /// </summary>
        public void SetParent(Batch batch, int parentID)
        {

            CCommandSetNodeParent cmd = new CCommandSetNodeParent();
            cmd.nodeID = this.ID;
            cmd.parentID = parentID;

            batch.AddCommand(this, cmd);
        }

        /// <summary>
        /// The command carries only this node's ID; the parentID argument is not copied into it.
        /// </summary>
        public void RemoveParent(Batch batch, int parentID)
        {

            CCommandRemoveNodeParent cmd = new CCommandRemoveNodeParent();
            cmd.nodeID = this.ID;
            batch.AddCommand(this, cmd);
        }

        public void RemoveParent(int parentID)
        {
            Batch batch = Batch.Instance;
            this.RemoveParent(batch, parentID);
            DoBatch(batch);
        }

        /// <summary>
        /// Allows or forbids one action type for the node as a whole.
        /// </summary>
        public void SetActionsOnNode(Batch batch, EActionType actionType, bool allowAction)
        {
            CCommandSetActionsOnNode command = new CCommandSetActionsOnNode();
            command.actionType = actionType;
            command.allowAction = allowAction;
            command.nodeID = this.ID;

            batch.AddCommand(this, command);
        }

        public void SetActionsOnNode(EActionType actionType, bool allowAction)
        {
            Batch batch = Batch.Instance;
            this.SetActionsOnNode(batch, actionType, allowAction);
            DoBatch(batch);
        }

        /// <summary>
        /// Sends a single-item list to allow or forbid one action on one item.
        /// </summary>
        public void SetActionsOnItems(Batch batch, EDT_GO_TYPE itemType, int itemIndex, EActionType actionType, bool allowAction)
        {
            CCommandSetActionsOnItems command = new CCommandSetActionsOnItems();
            CItemSetAction item = new CItemSetAction();
            item.itemType = itemType;
            item.itemIndex = itemIndex;
            item.actionType = actionType;
            item.allowAction = allowAction;

           command.ItemsActionsAllowanceList.Add(item);
           command.nodeID = this.ID;

           batch.AddCommand(this, command);
        }

        public void SetItemSelectable(Batch batch, EDT_GO_TYPE type, int index, bool selectable)
        {
            CCommandSetItemSelectable command = new CCommandSetItemSelectable();
            command.itemType = type;
            command.index = index;
            command.nodeID = this.ID;
            command.isSelectable = selectable;
            batch.AddCommand(command);
        }
        
        public void SetActionsOnItems(EDT_GO_TYPE itemType, int itemIndex, EActionType actionType, bool allowAction)
        {
            Batch batch = Batch.Instance;
            this.SetActionsOnItems(batch, itemType, itemIndex, actionType, allowAction);
            DoBatch(batch);
        }

        /// <summary>
        /// Queues one node-level command plus one per local bitmap, mesh, line and polygon; with
        /// two meshes, one line and no bitmaps or polygons that is four commands. Counts come from
        /// the local lists, so lines added with AddLineElement are not included.
        /// </summary>
        public void DisableAction(Batch batch, EActionType actionType)
        {
            this.SetActionsOnNode(batch, actionType, false);

            for (int i = 0; i < this.m_nodeStructure.Bitmaps.Count; ++i)
            {
                this.SetActionsOnItems(batch, EDT_GO_TYPE.EDT_GO_TYPE_IMAGE, i, actionType, false);
            }

            for (int i = 0; i < this.m_nodeStructure.Meshes.Count; ++i)
            {
                this.SetActionsOnItems(batch, EDT_GO_TYPE.EDT_GO_TYPE_MESH, i, actionType, false);
            }

            for (int i = 0; i < this.m_nodeStructure.Lines.Count; ++i)
            {
                this.SetActionsOnItems(batch, EDT_GO_TYPE.EDT_GO_TYPE_LINE, i, actionType, false);
            }

            for (int i = 0; i < this.m_nodeStructure.Polygons.Count; ++i)
            {
                this.SetActionsOnItems(batch, EDT_GO_TYPE.EDT_GO_TYPE_POLYGON, i, actionType, false);
            }
        }

        public void DisableAction(EActionType actionType)
        {
            Batch batch = Batch.Instance;
            this.DisableAction(batch, actionType);
            DoBatch(batch);
        }

        /// <summary>
        /// Stores a relation between two items of this node without queuing anything;
        /// StickTwoElementsFinalize sends all stored relations.
        /// </summary>
        public void StickTwoElementsAddRel(
            EDT_GO_TYPE parentElemType, int parentElemIndex,
            EDT_GO_TYPE childElemType, int childElemIndex, bool childElemIsStartPoint)
        {
            CRelation sceneNodeRelation = new CRelation();

            // Before creation this.ID is -1, which ReplaceIdsInRelations later replaces with the
            // real ID.
            sceneNodeRelation.Address_Node_ID = this.ID;
            sceneNodeRelation.Address_Element_Type = parentElemType;
            sceneNodeRelation.Address_Element_ID = parentElemIndex;

            sceneNodeRelation.Rel_Node_ID = this.ID;
            sceneNodeRelation.Rel_Element_Type = childElemType;
            sceneNodeRelation.Rel_Element_ID = childElemIndex;
            // The start-point flag is stored as 1 or 0.
            sceneNodeRelation.Rel_isStartPoint = (childElemIsStartPoint ? 1 : 0);

            m_relations.Add(sceneNodeRelation);
        }

        /// <summary>
        /// Same as the previous overload, with an extra arrow flag on the child item.
        /// </summary>
        public void StickTwoElementsAddRel(
                EDT_GO_TYPE parentElemType, int parentElemIndex,
                EDT_GO_TYPE childElemType, int childElemIndex, bool childElemIsStartPoint, bool childElemIsArrow)
        {
            var sceneNodeRelation = new CRelation();

            sceneNodeRelation.Address_Node_ID = this.ID;
            sceneNodeRelation.Address_Element_Type = parentElemType;
            sceneNodeRelation.Address_Element_ID = parentElemIndex;

            sceneNodeRelation.Rel_Node_ID = this.ID;
            sceneNodeRelation.Rel_Element_Type = childElemType;
            sceneNodeRelation.Rel_Element_ID = childElemIndex;
            sceneNodeRelation.Rel_isStartPoint = (childElemIsStartPoint ? 1 : 0);
            sceneNodeRelation.Rel_isArrow = childElemIsArrow;
            m_relations.Add(sceneNodeRelation);
        }

        /// <summary>
        /// Runs immediately on the shared batch and casts its single result to Vector[]; a result
        /// of another type throws InvalidCastException.
        /// </summary>
        public Vector[] GetBoundingEdges()
        {
            Batch batch = Batch.Instance;

            CCommandGetNodeBB command = new CCommandGetNodeBB();
            command.nodeID = this.ID;

            batch.AddCommand(this, command);
            batch.Run();

            return (Vector[])batch.SingleResult;
        }


        /// <summary>
        /// Same as GetBoundingEdges but for one item, chosen by type and index.
        /// </summary>
        public Vector[] GetElemBoundingEdges(EDT_GO_TYPE elemType, int elemIndex)
        {
            Batch batch = Batch.Instance;

            CCommandGetNodeItemBB command = new CCommandGetNodeItemBB();
            command.nodeID = this.ID;
            command.elemID = elemIndex;
            command.elemType = elemType;

            batch.AddCommand(this, command);
            batch.Run();

            return (Vector[])batch.SingleResult;
        }

        /// <summary>
        /// Fills in the real node ID for relations recorded while the ID was still -1, so call it
        /// after CreateNode has set the ID.
        /// </summary>
        private void ReplaceIdsInRelations()
        {
            foreach (var rel in m_relations)
            {
                if(rel.Address_Node_ID == NotInitializeID)
                    rel.Address_Node_ID = ID;
                if (rel.Rel_Node_ID == NotInitializeID)
                    rel.Rel_Node_ID = ID;
            }
        }

        /// <summary>
        /// Sends the stored relation list itself, not a copy, so relations added later change the
        /// same list.
        /// </summary>
        public void StickTwoElementsFinalize(Batch batch)
        {
            CCommandAddSceneNodeRelations addRelsCmd = new CCommandAddSceneNodeRelations();
            addRelsCmd.NodeRelations = new CNodeRelations();

            ReplaceIdsInRelations();

            addRelsCmd.NodeRelations.Relations = this.m_relations;

            batch.AddCommand(this, addRelsCmd);
        }

        /// <summary>
        /// Queues a relation between items of two possibly different nodes without storing it in
        /// m_relations.
        /// </summary>
        public void StickTwoNodes(Batch batch,
            int parentID, EDT_GO_TYPE parentElemType, int parentElemIndex,
            int childID, EDT_GO_TYPE childElemType, int childElemIndex, bool childElemIsStartPoint)
        {
            CCommandAddSceneNodeRelations addRelsCmd = new CCommandAddSceneNodeRelations();
            addRelsCmd.NodeRelations = new CNodeRelations();
            addRelsCmd.NodeRelations.Relations = new List<CRelation>();

            CRelation sceneNodeRelation = new CRelation();

            sceneNodeRelation.Address_Node_ID = parentID;
            sceneNodeRelation.Address_Element_Type = parentElemType;
            sceneNodeRelation.Address_Element_ID = parentElemIndex;

            sceneNodeRelation.Rel_Node_ID = childID;
            sceneNodeRelation.Rel_Element_Type = childElemType;
            sceneNodeRelation.Rel_Element_ID = childElemIndex;
            sceneNodeRelation.Rel_isStartPoint = Convert.ToInt32(childElemIsStartPoint);

            addRelsCmd.NodeRelations.Relations.Add(sceneNodeRelation);

            batch.AddCommand(this, addRelsCmd);
        }

        /// <summary>
        /// Uses this node as the child side of the relation.
        /// </summary>
        public void StickTwoNodes(Batch batch,
            int parentID, EDT_GO_TYPE parentElemType, int parentElemIndex,
            EDT_GO_TYPE childElemType, int childElemIndex, bool childIsStartPoint)
        {
            this.StickTwoNodes(batch, parentID, parentElemType, parentElemIndex, this.ID, childElemType, childElemIndex, childIsStartPoint);
        }

        /// <summary>
        /// Uses this node as the parent side of the relation.
        /// </summary>
        public void StickTwoNodes(Batch batch,
            EDT_GO_TYPE parentElemType, int parentElemIndex,
            int childID, EDT_GO_TYPE childElemType, int childElemIndex, bool childIsStartPoint)
        {
            this.StickTwoNodes(batch, this.ID, parentElemType, parentElemIndex, childID, childElemType, childElemIndex, childIsStartPoint);
        }

        /// <summary>
        /// Runs immediately and casts the batch's single result to Vector.
        /// </summary>
        public Vector MoveElementOnTop(EDT_GO_TYPE nodeItemType, int index)
        {
            Batch batch = Batch.Instance;
            this.MoveElementOnTop(batch, nodeItemType, index);
            batch.Run();

            return (Vector)batch.SingleResult;
        }

        public void MoveOnTop(Batch batch)
        {
            CCommandMoveOnTop command = new CCommandMoveOnTop();
            command.nodeID = this.m_nodeID;
            batch.AddCommand(this, command);
        }

        public void MoveElementOnTop(Batch batch, EDT_GO_TYPE nodeItemType, int index)
        {
            CCommandMoveItemOnTop command = new CCommandMoveItemOnTop();
            command.nodeID = this.m_nodeID;
            command.itemType = nodeItemType;
            command.index = index;

            batch.AddCommand(this, command);

        }


        /// <summary>
        /// Queues a hide only when the node is not already marked hidden, so a later transform
        /// change unhides it.
        /// </summary>
        public void HideNode(Batch batch)
        {
            if (m_isHide == false)
            {
                this.SetVisible(batch, false);
                this.m_isHide = true;
            }

        }

        /// <summary>
        /// Zero hides at once; any other value queues a delayed hide. The uint is cast to int, so
        /// values above int.MaxValue wrap to negative numbers.
        /// </summary>
        public void HideNodeAfterMilliseconds(Batch batch, uint numberOfMilliseconds)
        {
            if (numberOfMilliseconds == 0)
            {
                this.SetVisible(batch, false);
            }
            else
            {
                CCommandHideNodeAfterMilliseconds command = new CCommandHideNodeAfterMilliseconds();
                command.nodeID = this.m_nodeID;
                command.nOfMilliseconds = (int)numberOfMilliseconds;
                batch.AddCommand(this, command);
            }

            // Marked hidden even before a delayed hide takes effect, so a transform change in the
            // meantime queues a show.
            this.m_isHide = true;

        }

        public void HideNodeAfterMilliseconds(uint numberOfMilliseconds)
        {

            Batch batch = Batch.Instance;
            this.HideNodeAfterMilliseconds(batch, numberOfMilliseconds);
            batch.Run();
        }

        /// <summary>
        /// Sums squared distances from the first transfer point to each later point and divides by
        /// duration.
        /// </summary>
        private void SetLastSpeed(int duration, Vector[] transferPoints)
        {
            double len = 0;

            Vector p0 = transferPoints[0];
            for (int i = 1; i < transferPoints.Length; ++i)
            {
                len += (transferPoints[i] - p0).LengthSQ;
            }

            m_lastSpeed = len / duration;
        }

        /// <summary>
        /// Helper
        /// </summary>
        protected int DoBatch(Batch batch)
        {
            batch.Run();
            return m_nodeID;
        }

        /// <summary>
        /// Builds new lists for meshes, lines, polygons and stream objects but reuses the item
        /// objects, so edits to an existing item object are shared with the copy.
        /// </summary>
        protected CNodeStructure CloneNodestructure(CNodeStructure nodeStructure)
        {

            CNodeStructure newNodeStructure = new CNodeStructure();

            newNodeStructure.Meshes = new List<CMesh>();
            newNodeStructure.Lines = new List<CLine>();
            newNodeStructure.Polygons = new List<CPolygon>();
            newNodeStructure.StreamObjects = new List<CStreamObject>();

            foreach (CMesh mesh in nodeStructure.Meshes)
            {
                newNodeStructure.Meshes.Add(mesh);
            }

            foreach (CLine line in nodeStructure.Lines)
            {
                newNodeStructure.Lines.Add(line);
            }

            foreach (CPolygon polygon in nodeStructure.Polygons)
            {
                newNodeStructure.Polygons.Add(polygon);
            }

            foreach (CStreamObject obj in nodeStructure.StreamObjects)
            {
                newNodeStructure.StreamObjects.Add(obj);
            }


            return newNodeStructure;
        }

        /// <summary>
        /// Copies each entry field by field, so the returned list and its items are independent of
        /// the source.
        /// </summary>
        protected List<CNodeItemVisibility> CloneNodeItemVisibilityList(List<CNodeItemVisibility> visibilityList)
        {

            List<CNodeItemVisibility> cloned = new List<CNodeItemVisibility>(); ;

            foreach (CNodeItemVisibility item in visibilityList)
            {
                CNodeItemVisibility newItem = new CNodeItemVisibility();
                newItem.partIndex = item.partIndex;
                newItem.typeOfPart = item.typeOfPart;
                newItem.visible = item.visible;
                cloned.Add(newItem);
            }

            return cloned;
        }
    }



    #endregion

}
