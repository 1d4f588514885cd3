/*
 * Ties a scene Resource design object to its rendered ResourceNode and keeps that node in step
 * with the data. It sets the node's state from the preview index, from simulation animation
 * changes, and on property changes. An optional seize holding area is kept as a scene child
 * parented under the resource node: it is detached and re-parented whenever the node is rebuilt,
 * and its length is widened when the resource mesh would overlap it. ActionAdd and ActionRemove
 * run as undoable history actions. Before removing, ActionRemove caches the resource and seize
 * values it needs, so undo can rebuild both.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena3D.Design.Extensions;
using ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic;
using ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic.Render;
using ELDENIA.Arena.SimanDataProvider;
using ELDENIA.DataStore.Common;
using ELDENIA.DataStore.Engine;
using Resource = ELDENIA.Arena3D.Design.Resource;
using ELDENIA.Arena.UI.ToolWindows.Visualization;

namespace ELDENIA.Arena.Logic
{
    [BusinessClass("ELDENIA.Arena3D.Design.Resource")]
    public class BCResource : BCSimulationObjectBase
    {
        /// <summary>
        /// State name applied by InitResource when the preview window resets the node.
        /// </summary>
        public const string RESOURCE_STATE_IDLE = "Idle";
        public const string DATA_CLASS = "Resource";

        /// <summary>
        /// Last simulation-side resource received in AnimationObjectChanged; each change event
        /// overwrites it.
        /// </summary>
        private SimanDataProvider.Resource m_smResource;

        /// <summary>
        /// The base call always receives -32768 whatever parentID holds. A ResourceNode named after
        /// the resource replaces m_vrlNode, is initialised and built from Data, and is put in the
        /// preview state.
        /// </summary>
        public override void CreateVrlNode(Batch batch, int parentID = -32768)
        {
            base.CreateVrlNode(batch, -32768);

            m_vrlNode = new ResourceNode(batch, Data.Name);
            ResourceNode resourceNode = (ResourceNode)m_vrlNode;

            // Init and create mesh and animation templates
            resourceNode.Init(Data.ToArray(), false);
            resourceNode.Create(batch, Data);

            //set preview state
            resourceNode.SetState(batch, Data.Template.States[Data.PreviewStateIndex].Name);

            // Lock and selection are reapplied so the freshly built node reflects the business
            // object's current flags.
            if (Data.IsLocked)
                m_vrlNode.SetLock(batch, Data.IsLocked);

            if (Selected)
                m_vrlNode.SetSelected(batch, true);
        }

        /// <summary>
        /// Rebuilds the node while keeping the seize area attached. The seize is detached first,
        /// the old node deleted and a new one created. The scene object manager then remaps the old
        /// node ID to this object, and the seize is re-parented under the new ID.
        /// </summary>
        protected override void Recreate(Batch batch)
        {
            BCHoldingArea bC = null;
            // Taken before Delete and CreateVrlNode, because CreateVrlNode replaces m_vrlNode and
            // the old ID would otherwise be lost for UpdateVrlNodeID.
            int oldID = m_vrlNode.ID;
            if (this.Data.Seize != null)
            {
                bC = GetSeize();
                bC.RemoveParent(batch);
            }
            m_vrlNode.Delete(batch);
            CreateVrlNode(batch);
            m_sceneObjectManager.UpdateVrlNodeID(oldID, this);
            // bC was fetched only when the seize existed in the first check, so this second check
            // pairs the re-parenting with that detach.
            if (Data.Seize != null)
            {
                bC.SetParent(batch, m_vrlNode.ID);
            }

            if (Selected)
                m_vrlNode.SetSelected(batch, true);
        }

        /// <summary>
        /// After the node switches back to edit mode, it is returned to the preview state selected
        /// in Data.
        /// </summary>
        public override void SwitchToEditMode(Batch batch)
        {
            m_vrlNode.SwitchToEditMode(batch);
            ((ResourceNode)m_vrlNode).SetState(batch, Data.Template.States[Data.PreviewStateIndex].Name);
        }

        #region "Preview Window"
        /// <summary>
        /// Uses the shared Batch.Instance rather than a caller-supplied batch.
        /// </summary>
        public void InitResource()
        {
            ((ResourceNode)m_vrlNode).SetState(Batch.Instance, RESOURCE_STATE_IDLE);
        }

        /// <summary>
        /// Does nothing until a node exists. The event object is cast to the simulation resource,
        /// and the node state changes only for a Property change whose property code is 512. Any
        /// exception, including a failed cast, is reported through CReports instead of propagating.
        /// </summary>
        protected override void AnimationObjectChanged(object sender, ObjectChangeEventArgs args)
        {
            if (m_vrlNode == null)
                return;

            try
            {
                base.AnimationObjectChanged(sender, args);
                
                m_smResource = (SimanDataProvider.Resource)args.Object;

                string rName = m_smResource.Name;
                ResourceState state = m_smResource.State;
                string stateName = state.Name;

                if (args.ChangeType == ObjectChangeType.Property && args.Property == 512)
                    ((ResourceNode)m_vrlNode).SetState(stateName);
            }
            catch (Exception ex)
            {
                CReports.ReportError(ex);
            }
        }
        #endregion

        /// <summary>
        /// Returns null rather than an empty array when there is no seize area; otherwise the seize
        /// is the single scene child.
        /// </summary>
        public override DSBase[] GetSceneChildren()
        {
            if (Data.Seize != null)
                return new DSBase[] { Data.Seize };
            else
                return null;
        }

        /// <summary>
        /// Resolves the seize's business class through the scene object manager by the seize's ID;
        /// null when the resource has no seize.
        /// </summary>
        public BCHoldingArea GetSeize()
        {
            if (Data.Seize != null)
                return (BCHoldingArea)m_sceneObjectManager.GetBClass(Data.Seize.ID);

            return null;
        }

        /// <summary>
        /// Rebuilds this node first, then refreshes the seize so it is sized against the rebuilt
        /// resource.
        /// </summary>
        public override void RefreshApplicationObjectSize(Batch batch)
        {
            Recreate(batch);

            BCHoldingArea bcSeize = GetSeize();
            if (bcSeize != null)
                bcSeize.RefreshApplicationObjectSize(batch);
        }

        #region "Seize Area overlapping"
        /// <summary>
        /// Copies the two bounding corners so the caller's vectors are untouched. Each copy is
        /// rotated about Vector.Empty in YZ, XZ, then XY order, the last by the mesh Z angle plus
        /// plusRotationZ, and the absolute Y distance between them is returned. With no rotation,
        /// corners (-5,-2,0) and (5,2,0) give 4.
        /// </summary>
        private double CountWidth(Vector[] edges, Vector rotation, double plusRotationZ)
        {
            Vector point = Vector.Empty;
            Vector BBmin = new Vector(edges[0]);
            Vector BBmax = new Vector(edges[1]);
            BBmin.RotateYZBy(rotation.X, point);
            BBmin.RotateXZBy(rotation.Y, point);
            BBmin.RotateXYBy(rotation.Z + plusRotationZ, point);
            BBmax.RotateYZBy(rotation.X, point);
            BBmax.RotateXZBy(rotation.Y, point);
            BBmax.RotateXYBy(rotation.Z + plusRotationZ, point);
            return Math.Abs(BBmax.Y - BBmin.Y);
        }

        /// <summary>
        /// Width of the mesh across the seize direction for the node's current state. Returns 0
        /// without a node or when the current state name is not found in the template.
        /// </summary>
        public double GetWidth(double rotationZ)
        {
            if (m_vrlNode == null)
                return 0.0;

            double w0, w180;
            Vector[] edges = ((AnimatedMeshNode)m_vrlNode).GetElemBoundingEdges();
            string currentState = ((AnimatedMeshNode)m_vrlNode).GetCurrentState();
            SceneNodeState state = Data.Template.States.GetByArenaName<SceneNodeState>(currentState);
            if (state == null)
                return 0.0;

            // Two corners only describe one diagonal of the bounding box, so under rotation its Y
            // span can understate the box.
            w0 = CountWidth(edges, state.Mesh.Rotation, rotationZ);

            // Negating X on both corners gives the box's other diagonal; taking the larger of the
            // two spans covers both.
            edges[0].X *= -1d;
            edges[1].X *= -1d;
            w180 = CountWidth(edges, state.Mesh.Rotation, rotationZ);

            return Math.Max(w0, w180);
        }

        /// <summary>
        /// Seize Position.Length is treated as half the clearance, so the check compares the width
        /// with twice it. With a width of 80, a length of 30 and a scale of 1: 80 &gt; 60, so the
        /// length becomes 40 + 10 = 50. Requires Data.Seize to be non-null; the SeizeArea case
        /// checks this before calling.
        /// </summary>
        private void CheckSeizeOverlapped()
        {
            double objWidth = GetWidth(Data.Seize.Position.HorizontalAngle2.Z);
            if (objWidth > Data.Seize.Position.Length * 2)
            {
                Data.Seize.Position.SetLength(objWidth / 2.0 + 10.0 * UI.Services.Visualization.GraphicResourceProvider.ApplicationMeshesScale);
                // Makes the seize business class react to the new length.
                GetSeize().OnPropertyChanged("Position");
            }
        }
        #endregion

        public override void OnPropertyChanged(string propertyName)
        {
            // Changes are ignored before a node exists or while IgnoreVrlUpdate is set; names not
            // handled below go to the base class.
            if (m_vrlNode == null || IgnoreVrlUpdate)
                return;

            switch (propertyName)
            {
                case "PreviewState":
                    ((ResourceNode)m_vrlNode).SetState(Data.Template.States[Data.PreviewStateIndex].Name);
                    break;

                // A newly set seize area is first widened if needed, then the resource node is
                // marked selected.
                case "SeizeArea":   // update selected node
                    if (Data.Seize != null)
                    {
                        CheckSeizeOverlapped();
                        ((ResourceNode)m_vrlNode).SetSelected(true);
                    }
                    break;
                case "StyleClass":
                    // A style change needs a full node rebuild, not a state switch.
                    Recreate();
                    break;
                default:
                    base.OnPropertyChanged(propertyName);
                    break;
            }
        }

        #region "Object creation and destruction"

        /// <summary>
        /// Wraps the design object in a DataMemberInfo and delegates to the other constructor.
        /// </summary>
        public BCResource(Resource obj)
            : this(new DataMemberInfo(obj))
        {
        }

        public BCResource(DataMemberInfo data)
            :base(data)
        {
        }
        #endregion
        #region "Interfaces implementing/overriding"
        /// <summary>
        /// Typed view of base.Data; the explicit cast throws if the underlying object is not a
        /// Resource.
        /// </summary>
        public Resource Data
        {
            get
            {
                return (Resource)base.Data;
            }
        }

        /// <summary>
        /// Explorer children: the seize business class first when one exists, then always a link to
        /// the resource's scene node template.
        /// </summary>
        public override BCExplorerBase[] GetChildren()
        {
            List<BCExplorerBase> list = new List<BCExplorerBase>();
            
            BCHoldingArea bcSeize = GetSeize();
            if (bcSeize != null)
                list.Add(bcSeize);

            VDCSceneNodeTemplateLink templateLink = new VDCSceneNodeTemplateLink(Data.Template, Data);
            list.Add(new BCSceneNodeTemplateLink(templateLink));

            return list.ToArray();
        }

        public override int SortingPriority
        {
            get { return 5; }
        }

        public override string IconKey
        {
            get { return ICON_KEY; }
        }

        /// <summary>
        /// Implements "resources"
        /// </summary>
        public override ELDENIA.DataStore.Engine.IMember ParentData
        {
            // Creates a new folder object on every call, pointing at the Resources folder of the
            // owning scene; Data.Owner must be a Scene.
            get
            {
                return new VDCSceneFolderL2((Scene)Data.Owner, VDCSceneFolderL2Type.Resources);
            }
        }

        #endregion
        public const string ICON_KEY = "resource";

        /// <summary>
        /// Places the seize's node under this resource's node. Returns false, doing nothing, when
        /// the manager, the seize or this node is missing.
        /// </summary>
        public bool AddSeizeToScene(BCHoldingArea bcSeize)
        {
            if ((m_sceneObjectManager != null) && (bcSeize != null) && (m_vrlNode != null))
            {
                m_sceneObjectManager.AddVrlNode(bcSeize, m_vrlNode.ID);
                return true;
            }
            return false;
        }

        /// <summary>
        /// Registers the seize with the scene object manager. With initVRL its node is also
        /// parented under this node, which then needs m_vrlNode to exist. Returns null when the
        /// manager or seize is missing.
        /// </summary>
        public BCSceneObjectBase AddSeizeToSceneObjectManager(SeizeArea seize, bool initVRL = true)
        {
            if (m_sceneObjectManager != null && seize != null)
            {
                if (initVRL)
                {
                    BCSceneObjectBase bcSeize = m_sceneObjectManager.AddObject(seize);
                    m_sceneObjectManager.AddVrlNode(bcSeize, m_vrlNode.ID);
                    return bcSeize;
                }
                else
                {
                    return m_sceneObjectManager.AddObject(seize);
                }
            }
            return null;
        }

        /// <summary>
        /// seize must be non-null, since its ID is read whenever a manager exists.
        /// </summary>
        public void RemoveSeizeFromSceneObjectManager(SeizeArea seize)
        {
            if (m_sceneObjectManager != null)
            {
                m_sceneObjectManager.RemoveObject(seize.ID);
            }
        }

        /// <summary>
        /// Adds a resource as an undoable action and returns the new resource's ID, or null if the
        /// do delegate has not stored one when DoAction returns. The name is made unique through
        /// PGWResource.GetUniqueName only when enforceUniqueValue is set.
        /// </summary>
        public static string ActionAdd(ADK.UI.IActionHistoryContext historyContext, BCSceneRoot bcScene, string name, 
                                       bool enforceUniqueValue, Vector position, Vector rotation, double scale)
        {
            Scene scene = bcScene.Data;
            Library omLibrary = ((Visualization)scene.Owner).Library;

            string newName = enforceUniqueValue ? PGWResource.GetUniqueName(scene, name, 1) : name;
            string newObjectID = null;
            // The new resource is expected at the end of the collection, so the current count is
            // its index. The root path built from it is how the undo delegate finds the resource
            // again.
            int insertedIndex = scene.Resources.Count;
            ADK.UI.ActionHistoryPath path = PGWResource.GetRootPath(insertedIndex);

            historyContext.History.DoAction(delegate(ADK.UI.ActionState s)
            {
                //create resource
                Resource resource = scene.Resources.Add(BCSceneNodeTemplate.GetDefaultTemplate(scene, VDCSimulationObjectType.Resource));
                resource.Name = newName;
                // Cloned so the caller's vectors and the resource's values stay independent.
                resource.Position = position.Clone();
                resource.Rotation = rotation.Clone();
                resource.Scale = scale;

                //create VRL node
                BCSceneObjectBase bcResource = bcScene.AddToSceneObjectManager(resource);

                //set state
                ADK.UI.States.DataAccess_ObjectModified state = new ADK.UI.States.DataAccess_ObjectModified(bcResource, ADK.UI.ModificationType.Add);
                ADK.UI.Services.CStateServiceProvider.Instance.SetState(state);

                newObjectID = resource.ID;
                return true;
            },
            delegate(ADK.UI.ActionState s)
            {
                // Undo finds the resource through the property-grid context at the saved path. A
                // fresh BCResource over that data carries the Delete notification, followed by an
                // Explorer refresh of the Resources folder. Any exception, or a missing context,
                // makes undo return false.
                try
                {
                    //find resource in current scene
                    PGWResource pgw = (PGWResource)historyContext.GetContextByRootPath(path);
                    if (pgw != null)
                    {
                        Resource resource = pgw.Data;
                        BCResource bcResource = new BCResource(resource);

                        resource.Remove();

                        bcResource.Status = BusinessClassStatus.Deleted;
                        bcScene.RemoveFromSceneObjectManager(bcResource.ID);

                        //nodify the change
                        ADK.UI.States.DataAccess_ObjectModified state1 = new ADK.UI.States.DataAccess_ObjectModified(bcResource, ADK.UI.ModificationType.Delete);
                        ADK.UI.Services.CStateServiceProvider.Instance.SetState(state1);

                        //get corresponding collections business class
                        ADK.UI.BusinessClasses.BCExplorerBase bcCollection = ADK.UI.Services.CDataAccessServiceProvider.Instance.CreateBusinessClass(bcResource.ParentData) 
                                                                           as ADK.UI.BusinessClasses.BCExplorerBase;
                        if (bcCollection != null)
                        {
                            //nodify the change
                            state1 = new ADK.UI.States.DataAccess_ObjectModified(bcCollection, ADK.UI.ModificationType.Explorer);
                            ADK.UI.Services.CStateServiceProvider.Instance.SetState(state1);
                        }
                        return true;
                    }
                }
                catch
                {
                    //failed to undo
                }
                return false;
            });

            return newObjectID;
        }
        
        /// <summary>
        /// Only a business object whose Status is InProgress can be removed; otherwise returns
        /// false without touching history. All values undo needs are read before DoAction runs,
        /// because the removal discards the data.
        /// </summary>
        public override bool ActionRemove()
        {
            if (Status != ELDENIA.ADK.UI.BusinessClasses.BusinessClassStatus.InProgress)
                return false;

            //cache current info 
            Resource resource = Data;
            Scene scene = (Scene)resource.Owner;
            Library omLibrary = ((Visualization)scene.Owner).Library;
            string oldName = resource.Name;
            Vector oldPosition = resource.Position.Clone();
            Vector oldRotation = resource.Rotation.Clone();
            double oldScale = resource.Scale;
            bool oldLocked = resource.IsLocked;

            // The seize state is cached in one of two forms. An area without a line keeps its
            // property-grid point snapshot, while a line-based area keeps the line's position and
            // rotation.
            bool oldSeizeArea = (Data.Seize != null);
            object oldSeizePoints = null;
            Vector oldSeizeLinePosition = null;
            Vector oldSeizeLineRotation = null;
            bool oldSeizeIsLocked = false;
            int oldSeizeColor = 0;
            Vector oldSeizePosition = null;
            Vector oldSeizeRotation = null;

            
            if (Data.Seize != null)
            {
                oldSeizeIsLocked = Data.Seize.IsLocked;
                oldSeizeColor = Data.Seize.Color;
                oldSeizePosition = Data.Seize.Position;
                oldSeizeRotation = Data.Seize.Rotation;

                //cache seize area
                if (Data.Seize.Line == null)
                {
                    oldSeizePoints = ((ELDENIA.Arena.UI.ToolWindows.Visualization.PGWHoldingArea)GetSeize().PGWObject).Snapshot;
                }
                else
                {
                    //cache seize area line
                    oldSeizeLinePosition = Data.Seize.Line.Position.Clone();
                    oldSeizeLineRotation = Data.Seize.Line.Rotation.Clone();
                }
            }
            
            string oldTemplateID = resource.TemplateID;

            //make copy of current path
            ADK.UI.ActionHistoryPath path = PGWObject.GetRootPath();
            return History.DoAction(
                //remove
                delegate(ADK.UI.ActionState s)
                {
                    try
                    {
                        //find resource in current scene
                        PGWResource pgw = (PGWResource)GetContextByRootPath(path);
                        if (pgw != null)
                        {
                            Resource r = pgw.Data;
                            // The resource leaves the scene object manager before its data is
                            // removed.
                            RemoveFromSceneObjectManager(r);

                            BCResource bcResource = new BCResource(r);

                            r.Remove();

                            bcResource.Status = BusinessClassStatus.Deleted;

                            //nodify the change
                            ADK.UI.States.DataAccess_ObjectModified state1 = new ADK.UI.States.DataAccess_ObjectModified(bcResource, ADK.UI.ModificationType.Delete);
                            ADK.UI.Services.CStateServiceProvider.Instance.SetState(state1);

                            //get corresponding collections business class
                            ADK.UI.BusinessClasses.BCExplorerBase bcCollection = ADK.UI.Services.CDataAccessServiceProvider.Instance.CreateBusinessClass(bcResource.ParentData)
                                                                               as ADK.UI.BusinessClasses.BCExplorerBase;
                            if (bcCollection != null)
                            {
                                //nodify the change
                                state1 = new ADK.UI.States.DataAccess_ObjectModified(bcCollection, ADK.UI.ModificationType.Explorer);
                                ADK.UI.Services.CStateServiceProvider.Instance.SetState(state1);
                            }
                            return true;
                        }
                    }
                    catch { }
                    return false;
                },
                //undo remove
                delegate(ADK.UI.ActionState s)
                {
                    //add resource
                    Resource r = scene.Resources.Add(omLibrary.Templates[oldTemplateID]);

                    #region Add resource into collection at correct index
                    // The re-added resource starts at the end and is moved back to its old index
                    // when that index is valid. Removing index 2 of 5 leaves 4; the add puts the
                    // new one at index 4, and since 2 < 5 it moves back to 2.
                    int index = PGWEditorBase.ParseCollectionIndexFromPath(path);
                    if (index > -1 && index < scene.Resources.Count)
                        scene.Resources.Move(index, r);
                    #endregion Add resource into collection at correct index

                    r.Name = oldName;
                    r.Position = oldPosition.Clone();
                    r.Rotation = oldRotation.Clone();
                    r.Scale = oldScale;
                    r.IsLocked = oldLocked;

                    //add resource's seize area
                    if (oldSeizeArea)
                    {
                        // The seize data is restored before the resource is registered with the
                        // scene object manager. Its shape, either a snapshot or a line point, is
                        // restored after registration. The resource is added to the scene
                        // hierarchy last, followed by the Add notification.
                        r.SetSeizeSeizeArea();
                        r.Seize.Name = "Seize Area";
                        r.Seize.Position = oldSeizePosition;
                        r.Seize.Rotation = oldSeizeRotation;
                        r.Seize.IsLocked = oldSeizeIsLocked;
                        ((ELDENIA.Arena3D.Design.HoldingArea)r.Seize).Color = oldSeizeColor;
                    }

                    //create BCResource and VRL nodes
                    BCSceneObjectBase bcResource = AddToSceneObjectManager(r, false);

                    //update seize area, if it exists
                    if (oldSeizeArea)
                    {
                        //seize 
                        if (oldSeizePoints != null)
                        {
                            ((PGWHoldingArea)(new BCHoldingArea((ELDENIA.Arena3D.Design.HoldingArea)r.Seize).PGWObject)).Snapshot = oldSeizePoints;
                        }
                        else
                        {
                            //seize line
                            ELDENIA.Arena3D.Design.Point point = ((ELDENIA.Arena3D.Design.HoldingArea)r.Seize).SetLinePoint(0);
                            // Line point 0 gets cloned copies of the cached line values, so
                            // undoing more than once reuses unchanged originals.
                            point.Position = oldSeizeLinePosition.Clone();
                            point.Rotation = oldSeizeLineRotation.Clone();
                        }
                    }

                    //maintain heirarchy in scene
                    AddToScene(bcResource);

                    //nodify the change
                    ADK.UI.States.DataAccess_ObjectModified state = new ADK.UI.States.DataAccess_ObjectModified(bcResource, ADK.UI.ModificationType.Add);
                    ADK.UI.Services.CStateServiceProvider.Instance.SetState(state);
                    return true;
                });
        }
    }
}
