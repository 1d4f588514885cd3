using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Drawing;
using EngineLibrary;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.Visualization.StreamConversions;

namespace ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic
{
    /// <summary>
    /// Scene node that supports mesh states.
    /// </summary>
    [RLClass]
    public class AnimatedMeshNode : BaseSceneNode
    {
        #region fields
        protected Dictionary<string, int> m_MeshStates;
        protected Dictionary<string, MeshAnimation> m_AnimStates;
        protected List<bool> m_ElemRestrictions;
        protected string m_currentState;
        protected ApplicationGraphicResourceType m_animObjectType = ApplicationGraphicResourceType.Entity;
        bool m_isOnlyInEditModeVisible = true;
        #endregion
        #region ctor
        /// <summary>
        /// Creates a scene node instance.
        /// </summary>
        /// <param name="batch"> Graphical command collector</param>
        /// <param name="name">Node Name</param>
        public AnimatedMeshNode(Batch batch, string name)
            : base(batch, name)
        {
            m_MeshStates = new Dictionary<string, int>();
            m_AnimStates = new Dictionary<string, MeshAnimation>();
            m_ElemRestrictions = new List<bool>();
            m_currentState = "";
        }

        /// <summary>
        /// Creates a visual worldbuilder for an element group container. Refer to base class description for more detail.
        /// </summary>
        /// <param name="batch">Graphical command collector</param>
        public override void Create(Batch batch)
        {
            CreateNode(batch);
            SetRestriction(batch);
        }
        #endregion

        /// <summary>
        /// Restricts actions on the node and on its mesh items.
        /// </summary>
        /// <param name="batch">Graphical command collector</param>
        private void SetRestriction(Batch batch)
        {
            // Moving the node as a whole is always turned off.
            SetActionsOnNode(batch, EActionType.EAT_MOVE, false);
            // Index i of m_ElemRestrictions matches mesh index i only while meshes are added in
            // the same order as AddMeshWithRestriction appends these flags.
            bool[] restrictions = m_ElemRestrictions.ToArray();
            for (int i = 0; i < m_ElemRestrictions.Count; i++)
            {
                // Each mesh gets its own move flag (false for application resources, true for
                // other meshes), and every mesh is made unselectable.
                SetActionsOnItems(batch, EDT_GO_TYPE.EDT_GO_MESH, i, EActionType.EAT_MOVE, restrictions[i]);
                SetItemSelectable(batch, EDT_GO_TYPE.EDT_GO_MESH, i, false);
            }
        }

        #region public method
        /// <summary>
        /// Initializes mesh states.
        /// <param name="elements">Mesh and animation element collection</param>
        /// </summary>
        /// <param name="isOnlyInEditModeVisible">If this node is visible only in the edit mode, set true</param>
        public virtual void Init(ISceneElement[] elements, bool isOnlyInEditModeVisible)
        {
            // Only Mesh elements become states. Other scene elements are skipped.
            foreach (ISceneElement obj in elements)
            {
                if (obj is Mesh)
                {
                    Mesh meshElem = (Mesh)obj;
                    AddMeshState(meshElem, isOnlyInEditModeVisible);
                }
            }
            // The edit mode flag is stored after all meshes have been added, and it replaces any
            // value set by an earlier call.
            m_isOnlyInEditModeVisible = isOnlyInEditModeVisible;
        }

        /// <summary>
        /// Adds specified mesh as state.
        /// If this mesh is application resources, don't export the mesh, get the streamdata from GraphicResourceProvider and set all but Animate false
        /// </summary>
        /// <param name="meshElem">Mesh element</param>
        /// <param name="isOnlyEditStateVisible">If trun mesh is only in edit visible, set true </param>
        /// <param name="batch">Batch</param>
        /// <returns></returns>
        private int AddMeshWithRestriction(Mesh meshElem, bool isOnlyEditStateVisible, Batch batch = null)
        {
            if (meshElem.ResourceFile.IsApplicationResource)
            {
                // adjust because of the new mesh sizes of the ws meshes
                meshElem.Scale = GraphicResourceProvider.ApplicationMeshesScale;
                // The resource file name is parsed, ignoring case, as an
                // ApplicationGraphicResourceType member, and that member selects the stream data
                // that is shown instead of the file.
                object resourceType = Enum.Parse(typeof(ApplicationGraphicResourceType), meshElem.ResourceFile.Name, true);
                if (resourceType == null)
                {
                    return -1;
                }

                // Application resource meshes get false here, which turns off moving for that mesh
                // in SetRestriction.
                m_ElemRestrictions.Add(false);
                // Without a batch the mesh is added through AddMesh. With a batch it is added as a
                // mesh element through that batch with a fully transparent color.
                if (batch == null)
                {
                    return AddMesh(GraphicResourceProvider.Instance.GetApplicationResource((ApplicationGraphicResourceType)resourceType),
                        meshElem.Position, meshElem.Rotation, GraphicResourceProvider.ApplicationMeshesScale, isOnlyEditStateVisible, false);
                }

                return AddMeshElement(batch,
                    GraphicResourceProvider.Instance.GetApplicationResource((ApplicationGraphicResourceType)resourceType), 
                    meshElem.Position, meshElem.Rotation, GraphicResourceProvider.ApplicationMeshesScale, Color.FromArgb(0, 0, 0, 0), isOnlyEditStateVisible);
            }

            // Meshes loaded from their own resource file can be moved, and they get an extra 180
            // degrees around Z when added.
            m_ElemRestrictions.Add(true);
            if (batch == null)
            {
                return AddMesh(meshElem.ResourceFile, meshElem.Position, meshElem.Rotation + new Vector(0,0,180), meshElem.Scale, isOnlyEditStateVisible);
            }

            return AddMeshElement(batch, meshElem.ResourceFile, meshElem.Position, meshElem.Rotation + new Vector(0,0,180), meshElem.Scale, Color.FromArgb(0, 0, 0, 0), isOnlyEditStateVisible);
        }

        /// <summary>
        /// Adds specified mesh as state.
        /// </summary>
        /// <param name="meshElem">Mesh</param>
        /// <param name="isOnlyInEditModeVisible">If this state is only in edit mode visible, set true</param>
        public void AddMeshState(Mesh meshElem, bool isOnlyInEditModeVisible, Batch batch = null)
        {
            // The mesh's Owner must be a SceneNodeState. Its Name becomes the state key, so two
            // meshes with the same state name make Dictionary.Add throw.
            ELDENIA.Arena3D.Design.SceneNodeState state = (ELDENIA.Arena3D.Design.SceneNodeState)(meshElem.Owner);
            // The index returned by AddMeshWithRestriction is written back to the mesh, so
            // StartAnimation(batch, SceneNodeState) can find the same mesh later.
            meshElem.Index = AddMeshWithRestriction(meshElem, isOnlyInEditModeVisible, batch);
            m_MeshStates.Add(state.Name, meshElem.Index);
            // Only states whose mesh has an animation are entered in m_AnimStates. A state without
            // an animation is a key in m_MeshStates only.
            if (meshElem.Animation != null)
            {
                m_AnimStates.Add(state.Name, meshElem.Animation);
            }
        }

        public void AddAllStates(Batch batch, ISceneElement[] elements, bool isOnlyInEditModeVisible)
        {
            foreach (ISceneElement obj in elements)
            {
                if (obj is Mesh)
                {
                    Mesh meshElem = (Mesh)obj;
                    AddMeshState(meshElem, isOnlyInEditModeVisible, batch);
                }
            }
            m_isOnlyInEditModeVisible = isOnlyInEditModeVisible;
        }

        /// <summary>
        /// Removes all mesh states.
        /// </summary>
        /// <param name="batch">Batch</param>
        public void RemoveAllStates(Batch batch)
        {
            // Every state mesh is removed from the engine before both maps are cleared.
            // m_currentState and m_ElemRestrictions are left unchanged.
            foreach (int i in m_MeshStates.Values)
            {
                RemoveElement(batch, EDT_GO_TYPE.EDT_GO_MESH, i);
            }
            m_MeshStates.Clear();
            m_AnimStates.Clear();
        }
        #endregion

        /// <summary>
        /// Sets a new mesh state.
        /// </summary>
        /// <param name="batch">Graphical command collector</param>
        /// <param name="stateName">State name</param>
        public void SetState(Batch batch, string stateName)
        {
            if (String.IsNullOrEmpty(stateName))
            {
                return;
            }
            // An unknown state name hides the whole node but is still stored as current. The next
            // valid SetState then sees no matching key and makes the node visible again.
            if (!m_MeshStates.ContainsKey(stateName))
            {
                SetVisible(batch, false);
                m_currentState = stateName;
                return;
            }

            // if current mesh state is not set to an existing one
            if (!m_MeshStates.ContainsKey(m_currentState))
            {
                // show
                SetVisible(batch, true);
            }

            // make m_meshIndex mesh active if state is set; set animation if exists
            SetVisibleNodeItem(batch, stateName);
            m_currentState = stateName;
            if (m_AnimStates.ContainsKey(stateName))
            {
                // start or unpause animation
                int meshIndex = m_MeshStates[stateName];
                StartAnimation(batch, meshIndex, m_AnimStates[stateName]);
            }
            else if (m_AnimStates.Count > 0)
            {
                // if just first has animation, should set animation to none for next mesh state
                // otherwise next mesh state will keep that animation when set data
                int meshIndex = m_MeshStates[stateName];
                SetNoAnimation(batch, meshIndex);
            }
        }

        /// <summary>
        /// Sets a new mesh state.
        /// </summary>
        /// <param name="state">State name</param>
        public void SetVisibleNodeItem(string stateName)
        {
            Batch batch = Batch.Instance;
            SetVisibleNodeItem(batch, stateName);
            // The shared batch is created and executed in one call.
            DoBatch(batch);
        }

        /// <summary>
        /// Prepares all mesh state list, and sets the designated one as visible why the others as invisible.
        /// </summary>
        /// <param name="batch">Batch</param>
        /// <param name="stateName">State name</param>
        private void PrepareVisibleNodeItem(Batch batch, string stateName)
        {
            // The visibility list is rebuilt from scratch. When stateName is not a key, meshIndex
            // stays -1 and every state mesh is listed as hidden.
            ClearVisibilityNodeItemList();

            int meshIndex = -1;
            if (m_MeshStates.ContainsKey(stateName))
            {
                meshIndex = m_MeshStates[stateName];
            }

            foreach (int i in m_MeshStates.Values)
            {
                if (i == meshIndex)
                {
                    AddVisibilityNodeItem(EDT_GO_TYPE.EDT_GO_MESH, i, true);
                }
                else
                {
                    AddVisibilityNodeItem(EDT_GO_TYPE.EDT_GO_MESH, i, false);
                }
            }
        }

        /// <summary>
        /// Prepares all mesh state list, and sets the designated one as visible why the others as invisible, and execute SetVisibleNodeItems method.
        /// </summary>
        /// <param name="batch">Batch</param>
        /// <param name="stateName">State name</param>
        public void SetVisibleNodeItem(Batch batch, string stateName)
        {
            // The visibility list is only prepared here and then sent through SetVisibleNodeItems.
            PrepareVisibleNodeItem(batch, stateName);
            SetVisibleNodeItems(batch);
        }

        private CStreamObject GetApplicationResource()
        {
            // Get the type of the script.
            string type = this.GetType().Name;
            // TransporterUnitNode does not follow the naming pattern, so it is mapped to
            // Transporter directly.
            if (this is TransporterUnitNode)
            {
                type = ApplicationGraphicResourceType.Transporter.ToString();
            }
            else
            {
                // The last four characters of the class name are dropped, so for example
                // "AnimatedMeshNode" becomes "AnimatedMesh". The result must parse as an
                // ApplicationGraphicResourceType member.
                type = type.Substring(0, type.Length - 4);
            }
            //select right stream data from resource provider
            object resourceType = Enum.Parse(typeof(ApplicationGraphicResourceType), type, true);
            if (resourceType == null)
            {
                resourceType = ApplicationGraphicResourceType.Entity;
            }
            return GraphicResourceProvider.Instance.GetApplicationResource((ApplicationGraphicResourceType)resourceType);
        }

        /// <summary>
        /// Sets a new mesh state.
        /// </summary>
        /// <param name="stateName">State name</param>
        [RLMethod]
        public void SetState(string stateName)
        {
            Batch batch = Batch.Instance;
            SetState(batch, stateName);
            DoBatch(batch);
        }

        /// <summary>
        /// Returns the current mesh state.
        /// </summary>
        /// <returns>Current mesh state</returns>
        public string GetCurrentState()
        {
            return m_currentState;
        }

        /// <summary>
        /// Starts animation from given startFrame ending with given endFrame. If endFrame is Last, this is endless animation.
        /// </summary>
        /// <param name="batch">Graphical command collector</param>
        /// <param name="meshId">Mesh index</param>
        /// <param name="AnimationInfo">Mesh animation information</param>
        public void StartAnimation(Batch batch, int meshIndex, MeshAnimation anim)
        {
            StartAnimation(batch, meshIndex, anim.StartFrame, anim.EndFrame, anim.IsLoop, anim.Speed);
        }

        /// <summary>
        /// Sends the command to stop the animation.
        /// </summary>
        /// <param name="batch">Graphical command collector</param>
        /// <param name="meshIndex">Mesh index</param>
        public void SetNoAnimation(Batch batch, int meshIndex)
        {
            // Frames 0 to 0 with no loop act as the "no animation" setting for this mesh.
            StartAnimation(batch, meshIndex, 0, 0, false, 1);
        }

        /// <summary>
        /// Creates a sequence animation that consists of Timeline animation and Mesh animation.
        /// </summary>
        /// <param name="batch">Graphical command collector</param>
        /// <param name="duration">Timeline duration in milliseconds</param>
        /// <param name="transferPoints">Destination coordinates</param>
        /// <param name="stateName">State name</param>
        public void CreateLineTransferAnimationWithAnimation(Batch batch, int duration, Vector[] transferPoints, string stateName)
        {
            if (m_MeshStates.ContainsKey(stateName)) // has state and animation
            {
                // The visibility list for the target state is prepared first so the transfer
                // command can copy it.
                PrepareVisibleNodeItem(batch, stateName);
                if (m_AnimStates.ContainsKey(stateName))
                {
                    CreateLineTransferAnimationWithAnimation(batch, duration, transferPoints, m_AnimStates[stateName]);
                }
                else
                {
                    CreateLineTransferAnimation(batch, duration, transferPoints, true);
                }
                // The current state changes only when stateName is a known state. For an unknown
                // name the node moves without mesh visibility and the old state is kept.
                m_currentState = stateName;
            }
            else
            {
                CreateLineTransferAnimation(batch, duration, transferPoints, false);
            }
        }

        public void CreateLineTransferAnimationWithAnimation(Batch batch, int duration, Vector[] transferPoints, MeshAnimation anim)
        {
            // The node is unhidden before the transfer so the moving mesh can be seen.
            UnHide(batch);

            CCommandNodeLinearTransfer cCommandNodeLinearTransfer = new CCommandNodeLinearTransfer();
            cCommandNodeLinearTransfer.nodeID = this.m_nodeID;
            cCommandNodeLinearTransfer.duration = duration;
            // The transfer always starts from a base rotation of -90 degrees around Z.
            cCommandNodeLinearTransfer.baseRotation = new Vector(0, 0, -90);
            cCommandNodeLinearTransfer.transferPoints = transferPoints;
            // The command gets a copy of the visibility list, so later changes to
            // m_nodeItemsVisibility do not change the command that is already queued.
            cCommandNodeLinearTransfer.nodeItemsList = CloneNodeItemVisibilityList(this.m_nodeItemsVisibility);
            cCommandNodeLinearTransfer.animationStartFrame = anim.StartFrame;
            cCommandNodeLinearTransfer.animationEndFrame = anim.EndFrame;
            cCommandNodeLinearTransfer.animationLoop = anim.IsLoop;
            cCommandNodeLinearTransfer.animationSpeed = anim.Speed;

            // The stored position jumps to the last transfer point as soon as the command is
            // queued, before the move runs. An empty point array throws here.
            this.m_position = transferPoints[transferPoints.Length - 1];

            batch.AddCommand(this, cCommandNodeLinearTransfer);
        }

        public void StartAnimation(Batch batch, int meshIndex, int startFrame, int endFrame, bool isLoop, int speed)
        {
            EngineLibrary.CCommandSetMeshAnimation cCommandSetMeshAnimation = new CCommandSetMeshAnimation();
            cCommandSetMeshAnimation.nodeID = ID;
            cCommandSetMeshAnimation.meshId = meshIndex;
            cCommandSetMeshAnimation.startFrame = startFrame;
            cCommandSetMeshAnimation.endFrame = endFrame;
            cCommandSetMeshAnimation.speed = speed;
            cCommandSetMeshAnimation.loop = isLoop;

            batch.AddCommand(this, cCommandSetMeshAnimation);
        }

        public void StartAnimation(Batch batch, ELDENIA.Arena3D.Design.SceneNodeState animationState)
        {
            StartAnimation(batch, animationState.Mesh.Index, animationState.Mesh.Animation);
        }

        public override void SetEditStateVisibility(Batch batch, bool flag)
        {
            // With no edit state items there is nothing to show or hide.
            if(m_editStateVisibleItems.Count == 0)
            {
                return;
            }

            // Hiding goes through the base class. Only showing is filtered by the current state
            // here.
            if (!flag)
            {
                base.SetEditStateVisibility(batch, flag);
                return;
            }

            EngineLibrary.CCommandSetVisibilityOfNodeItems cCommandSetVisibilityOfNodeItems = new EngineLibrary.CCommandSetVisibilityOfNodeItems();           
            cCommandSetVisibilityOfNodeItems.nodeID = m_nodeID;
            cCommandSetVisibilityOfNodeItems.nodeItemsList = new List<CNodeItemVisibility>();
            foreach (StructSceneNodeItem structure in this.m_editStateVisibleItems)
            {
                // Always we have to update list, because AGX Mesh update can cause animation task addition.
                if (structure.nodeItemType != EDT_GO_TYPE.EDT_GO_MESH || (structure.nodeItemType == EDT_GO_TYPE.EDT_GO_MESH && this.m_MeshStates.ContainsKey(this.m_currentState) && structure.index == this.m_MeshStates[this.m_currentState]))
                {
                    CNodeItemVisibility itemVisibility = new CNodeItemVisibility();
                    itemVisibility.partIndex = structure.index;
                    itemVisibility.typeOfPart = structure.nodeItemType;
                    itemVisibility.visible = flag;
                    cCommandSetVisibilityOfNodeItems.nodeItemsList.Add(itemVisibility);
                }
            }
            batch.AddCommand(this, cCommandSetVisibilityOfNodeItems);
        }

        public void RemoveAnimators()
        {
            Batch batch = Batch.Instance;
            RemoveAnimators(batch);
            // This overload runs the batch itself, so it must not be called while another batch on
            // the shared instance is being filled.
            batch.Run();
        }

        public void RemoveAnimators(Batch batch)
        {
            CCommandRemoveAnimators cCommandRemoveAnimators = new CCommandRemoveAnimators(ID);
            cCommandRemoveAnimators.nodeID = ID;
            batch.AddCommand(this, cCommandRemoveAnimators);
        }

        /// <summary>
        /// Gets the bounding box of this element. 
        /// </summary>
        public Vector[] GetElemBoundingEdges()
        {
            Vector[] edges = null;
            
            // The result is null when the current state has no mesh, for example before the first
            // valid SetState.
            if (this.m_MeshStates.ContainsKey(m_currentState))
            {
                edges = GetElemBoundingEdges(EDT_GO_TYPE.EDT_GO_MESH, m_MeshStates[m_currentState]);
            }

            return edges;
        }
    }
}
