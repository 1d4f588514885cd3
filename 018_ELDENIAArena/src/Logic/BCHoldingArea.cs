/*
 * Connects the queue, seize-area and storage holding areas of a 3D design scene to their rendered
 * nodes, and lays simulation entities out along them. BCHoldingArea sets its kind and icon from
 * the design object's class when it is built. CreateHoldingArea builds either a line node or a
 * point node, and geometry property changes rebuild it through Recreate. Entities go either to a
 * design point chosen by their index or along the line, using the running offset
 * m_lastFreePosition that AddEntity, RemoveEntity and ChangePositionInLineQueue share, so
 * placements must run in index order from 0. BCStorage reuses this layout without parent
 * transforms and adds undoable add and remove editor actions.
 */
using System;
using System.Collections.Generic;

using ELDENIA.ADK;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.Registration;

using ELDENIA.Arena.SimanDataProvider;

using ELDENIA.Arena.UI;
using ELDENIA.Arena.UI.APIShim;
using ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic;
using ELDENIA.Arena.UI.ToolWindows.Visualization;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.Services;

using ELDENIA.Arena3D.Design;

using ELDENIA.DataStore.Common;
using ELDENIA.DataStore.Engine;
using ELDENIAEngLib;

namespace ELDENIA.Arena.Logic
{
    #region BCHoldingArea
    /// <summary>
    /// Practically an abstract base class for holding objects
    /// </summary>
    [BusinessClass("ELDENIA.Arena3D.Design.SeizeArea")]
    public class BCHoldingArea : BCSceneObjectBase
    {
        /// <summary>
        /// Icon keys that IconKey can report; the constructor assigns only the queue, seize and
        /// storage keys.
        /// </summary>
        public const string ICON_KEY_QUEUE = "queue";
        public const string ICON_KEY_STORAGE = "storage";
        public const string ICON_KEY_SEIZE = "seize";
        public const string ICON_KEY_PARKING_AREA = "parkingarea";
        public const string ICON_KEY_RIDE_POINT = "ridepoint";

        /// <summary>
        /// Set once in the constructor; it decides rename permission, removal behaviour and
        /// ParentData.
        /// </summary>
        private HoldingAreaType m_type;
        private string m_icon;
        protected ELDENIA.Arena.SimanDataProvider.Queue m_smHoldingArea;

		/// <summary>
		/// Distance along the line already used by placed entities. It is reset to 0 when index 0
		/// is placed or when RemoveEntity lays the line out again.
		/// </summary>
		protected double m_lastFreePosition = 0.0;
        protected double m_removedEntitySize;
        /// <summary>
        /// Each entity takes up its bounding width times this factor along the line; for example, a
        /// width of 10 uses 12 units.
        /// </summary>
        protected static double SPACING_PERCENTAGE = 1.2;

        /// <summary>
        /// -32768 serves as the "no parent node" value throughout this class.
        /// </summary>
        protected int m_parentVrlID = -32768;

        public BCHoldingArea(Arena3D.Design.HoldingArea obj) : this(new DataMemberInfo(obj)) { }
        
        /// <summary>
        /// Picks the kind from the runtime design class. Any holding area that is not a Queue,
        /// SeizeArea or Storage makes construction throw.
        /// </summary>
        public BCHoldingArea(DataMemberInfo data)
            : base(data)
        {
            if (Data is Arena3D.Design.Queue)
            {
                m_type = HoldingAreaType.Queue;
                m_icon = ICON_KEY_QUEUE;
            }
            else if (Data is Arena3D.Design.SeizeArea)
            {
                m_type = HoldingAreaType.SeizeArea;
                m_icon = ICON_KEY_SEIZE;
            }
            else if (Data is Arena3D.Design.Storage)
            {
                m_type = HoldingAreaType.Storage;
                m_icon = ICON_KEY_STORAGE;
            }
            else
            {
                throw new System.Exception("Invalid data type.");
            }
        }

        #region BCBase Overrides
        /// <summary>
        /// Typed view of the base data; the cast throws if the underlying object is not a
        /// HoldingArea.
        /// </summary>
        new public Arena3D.Design.HoldingArea Data { get { return (Arena3D.Design.HoldingArea)base.Data; } }
        public override string IconKey { get { return m_icon; } }
        public override bool IsRenameEnabled
        {
            get
            {
                // Seize areas always refuse renaming; other kinds defer to the base rule.
                if (m_type == HoldingAreaType.SeizeArea)
                    return false;
                else
                    return base.IsRenameEnabled;
            }
        }

        /// <summary>
        /// For a seize area, removal means switching off the owning resource's SeizeArea flag
        /// rather than deleting a scene object. Other kinds use the base removal.
        /// </summary>
        public override bool ActionRemove()
        {
            if (m_type == HoldingAreaType.SeizeArea)
            {
                // This needs to be done manually bc the seize area doesn't really exist in the scene and the root is the resource.
                if (Status != BusinessClassStatus.Ok) return false;

                if (PGWObject is PGWSeizeArea)
                {
                    // Cutting the root path after its second element makes GetContextByRootPath
                    // resolve the owning resource's wrapper instead of the seize area itself.
                    ActionHistoryPath path = PGWObject.GetRootPath();
                    if (path != null && path.Next != null)
                    {
                        path.Next.SetNext(null);
                        PGWResource resource = (PGWResource)GetContextByRootPath(path);
                        resource.SeizeArea = false;
                        return true;
                    }
                }
                // Reached when the wrapper is not a seize-area wrapper or the path is too short to
                // contain the resource.
                return false;
            }
            else
            {
                return base.ActionRemove();
            }
        }

        /// <summary>
        /// Scales the base object, every point position and the line vector by the same factor, and
        /// only when the status is valid. For example, a rate of 0.01 moves a point at (250,0,0) to
        /// (2.5,0,0); rotations are unchanged.
        /// </summary>
        public override void RescaleObject(double conversionRate)
        {
            if (IsStatusValid) {
                base.RescaleObject(conversionRate);

                foreach (ELDENIA.Arena3D.Design.Point point in Data.Points) {
                    point.Position *= conversionRate;
                }

                if (Data.Line != null) {
                    Data.Line.Position = Data.Line.Position * conversionRate;
                }
            }
        }

        /// <summary>
        /// Queues and storages sit under a second-level folder of the owning scene, while a seize
        /// area sits under its owning resource. The Owner casts throw if the owner has another
        /// type.
        /// </summary>
        public override DataStore.Engine.IMember ParentData
        {
            get
            {
                switch (m_type)
                {
                    case HoldingAreaType.Queue:
                        return new VDCSceneFolderL2((Scene)Data.Owner, VDCSceneFolderL2Type.Queues);
                    case HoldingAreaType.Storage:
                        return new VDCSceneFolderL2((Scene)Data.Owner, VDCSceneFolderL2Type.Storages);
                    case HoldingAreaType.SeizeArea:
                        return (ELDENIA.Arena3D.Design.Resource)Data.Owner;
                    default:
                        return null;
                }
            }
        }
        #endregion

        #region BCSceneObject Overrides

        /// <summary>
        /// The base is always called with the no-parent value, so parenting happens only in
        /// CreateHoldingArea. A real parent ID is required here, but the base work has already run
        /// before the check throws.
        /// </summary>
        public override void CreateVrlNode(Batch batch, int parentID = -32768)
        {
            base.CreateVrlNode(batch, -32768);
            if (parentID == -32768)
            {
                throw new System.Exception("invalid parentID parameter value");
            }
            m_parentVrlID = parentID;
            CreateHoldingArea(batch);
        }

        /// <summary>
        /// Chooses a line node when a line exists and a point node otherwise. Init must receive the
        /// data array before Create. Parent, lock and selection are then reapplied, so a rebuilt
        /// node keeps those states.
        /// </summary>
        protected void CreateHoldingArea(Batch batch)
        {
            if (Data.Line != null)
                this.m_vrlNode = new HoldingLine(batch);
            else
                this.m_vrlNode = new HoldingPoints(batch);
            m_vrlNode.Init(Data.ToArray());
            this.m_vrlNode.Create(batch, Data);

            if (m_parentVrlID != -32768)
            {
                this.m_vrlNode.SetParent(batch, m_parentVrlID);
            }
            if (Data.IsLocked)
            {
                m_vrlNode.SetLock(batch, Data.IsLocked);
            }
            if (Selected)
            {
                m_vrlNode.SetSelected(batch, true);
            }
        }

        /// <summary>
        /// Deletes the current node and builds a new one under the owner's node when the owner is a
        /// SceneNode. The old ID is kept so the scene object manager can remap it to the new node.
        /// </summary>
        protected override void Recreate(Batch batch)
        {
            int vrlIDToRemove = m_vrlNode.ID;
            m_vrlNode.Delete(batch);
            if (Data.Owner is SceneNode)
            {
                SceneNode parentNode = (SceneNode)Data.Owner;
                // The parent business class is found by the owner's design ID, and its engine ID
                // becomes the new parent.
                BCSceneObjectBase parent = m_sceneObjectManager.GetBClass(parentNode.ID);
                CreateVrlNode(batch, parent.GetEngID());
            }
            else
            {
                CreateVrlNode(batch, -32768);
            }

            // Update objectsManager
            m_sceneObjectManager.UpdateVrlNodeID(vrlIDToRemove, this);
        }

        /// <summary>
        /// Uses the shared batch and runs it at once; the overload below only queues the command on
        /// the caller's batch.
        /// </summary>
        public void RemoveParent()
        {
            Batch batch = Batch.Instance;
            m_vrlNode.RemoveParent(batch, m_parentVrlID);
            batch.Run();
        }

        public void RemoveParent(Batch batch)
        {
            m_vrlNode.RemoveParent(batch, m_parentVrlID);
        }
        /// <summary>
        /// The ID passed here is not stored in m_parentVrlID, so RemoveParent still detaches from
        /// the parent recorded by CreateVrlNode.
        /// </summary>
        public void SetParent(Batch batch, int parentID)
        {
            m_vrlNode.SetParent(batch, parentID);
        }

        /// <summary>
        /// Returns the line vector's length, or -1 when the area uses points instead of a line.
        /// </summary>
        public double HoldingLineLenght()
        {
            double length = -1;
            if (Data.Line != null)
            {
                length = Data.Line.Position.Length;
            }
            return length;
        }
        #endregion

        /// <summary>
        /// A size change rebuilds the whole node rather than adjusting it.
        /// </summary>
        public override void RefreshApplicationObjectSize(Batch batch)
        {
            Recreate(batch);
        }

        public double RemovedEntitySize
        {
            set { m_removedEntitySize = value; }
            get { return m_removedEntitySize; }
        }

        /// <summary>
        /// Scans the scene's entities in order and returns the first whose SimIndex matches, or
        /// null if none does. RemoveEntity calls this once for each queue slot.
        /// </summary>
        protected ELDENIA.Arena3D.Design.Entity GetEntityBySimIndex(int simIndex)
        {            
            Scene scene = ((Visualization)Data.Root).SceneDesign;
            foreach (ELDENIA.Arena3D.Design.Entity ent in scene.Entities)
            {
                if (ent.SimIndex == simIndex)
                    return ent;
            }
            return null;
        }

        /// <summary>
        /// Advances m_lastFreePosition by one slot and returns a vector along the line's direction
        /// whose length reaches that slot's centre plus the box offset. With width 10 and offset 0,
        /// the first call gives length 6 and the second gives 18. Every call consumes a slot.
        /// </summary>
        protected Vector GetNewPosInLineQueue(BCEntity ccEntity)
        {            
            BoundingBox boundingBox = ccEntity.GetBBox("Image¦Queue");
            Vector newPos = new Vector(Data.Line.Position);
            m_lastFreePosition += boundingBox.Width * SPACING_PERCENTAGE;
            newPos.SetLength((m_lastFreePosition - boundingBox.Width * SPACING_PERCENTAGE / 2) + boundingBox.Offset);
            return newPos;
        }

        /// <summary>
        /// An entity is placed when the line is longer than the used distance plus its raw width,
        /// or when it is at index 0, which is placed even if it overflows. Otherwise it is hidden
        /// and false is returned. On a 100-unit line with width 10, the eighth entity passes (100
        /// &gt; 94) and the ninth fails (100 &gt; 106 is false).
        /// </summary>
        protected bool ChangePositionInLineQueue(Batch batch, int holdingIndex, BCEntity ccEntity, Vector parentPosition, Vector parentRotation)
        {            
            if (Data.Line == null) return false;
            Vector newRot;
            double lineLength = HoldingLineLenght();
            if (lineLength > m_lastFreePosition + ccEntity.GetBBox("Image¦Queue").Width ||
                holdingIndex == 0)
            {
                Vector newPos = GetNewPosInLineQueue(ccEntity);
                // Faces the entity opposite to the line's horizontal angle. Z is wrapped once, so
                // 270 + 180 = 450 becomes 90, and X is forced to 0.
                newRot = Data.Line.Position.HorizontalAngle2 + new Vector(0, 0, 180);
                if (newRot.Z > 360)
                    newRot.Z -= 360;
                
                newRot.X = 0;
                
                // The slot offset is relative to the area's own position; the parent position and
                // rotation are passed through to the entity.
                ccEntity.SetPositionInHoldingArea(batch, this.Data.Position + newPos, newRot, parentPosition, parentRotation);
                return true;
            }
            else
            {
                ccEntity.Hide(Batch.Instance);
                return false;
            }
        }

        /// <summary>
        /// Sets the entity's seize image state before placing it. On a line, index 0 restarts the
        /// offset, so calls must come in index order. With points, an index past the last point
        /// leaves the entity where it is. The shared batch is run at the end.
        /// </summary>
        public void AddEntity(BCEntity ccEntity, int holdingIndex, Vector parentPosition, Vector parentRotation)
        {            
            Batch batch = Batch.Instance;
            ccEntity.SetState(batch, "Image¦Seize");
            if (Data.Line != null)
            {
                if (holdingIndex == 0)
                    m_lastFreePosition = 0;
                ChangePositionInLineQueue(batch, holdingIndex, ccEntity, parentPosition, parentRotation);
            }
            else
            {
                if (holdingIndex < Data.Points.Count)
                {
                    Arena3D.Design.Point wayPoint = Data.Points[holdingIndex];
                    ccEntity.SetPositionInHoldingArea(batch, this.Data.Position + wayPoint.Position, wayPoint.Rotation, parentPosition, parentRotation);
                }
            }
            batch.Run();
        }

        /// <summary>
        /// Runs only for line areas whose simulation holding area has Shift set. It lays out every
        /// non-null occupant again from offset 0, and casts the holding area to a Queue, which
        /// throws for another type.
        /// </summary>
        public void RemoveEntity(Batch batch, ELDENIA.Arena.SimanDataProvider.HoldingArea smHoldingArea, Vector parentPosition, Vector parentRotation)
        {            
            if (Data.Line == null || !smHoldingArea.Shift)
                return;

            m_lastFreePosition = 0;
            for (int i = 0; i < ((ELDENIA.Arena.SimanDataProvider.Queue)smHoldingArea).Count; i++)
            {
                if (((ELDENIA.Arena.SimanDataProvider.Queue)smHoldingArea)[i] != null) // There's a NULL entity on the holding line
                {
                    // Occupants are matched to design entities by their Number against SimIndex;
                    // slots without a match are skipped.
                    ELDENIA.Arena3D.Design.Entity ent = GetEntityBySimIndex(((ELDENIA.Arena.SimanDataProvider.Queue)smHoldingArea)[i].Number);
                    if (ent != null)
                    {
                        BCEntity ccEntity = (BCEntity)m_sceneObjectManager.GetBClass(ent.ID);
                        if (ccEntity != null)
                        {
                            if (Data.Line == null)
                            {
                                if (i >= Data.Points.Count)
                                    break;
                                ccEntity.SetPositionInHoldingArea(batch, this.Data.Position + Data.Points[i].Position, Data.Points[i].Rotation, parentPosition, parentRotation);
                            }
                            else
                            {
                                // The first entity that no longer fits is hidden and the loop
                                // ends, so later occupants keep their previous positions.
                                if (!ChangePositionInLineQueue(batch, i, ccEntity, parentPosition, parentRotation))
                                    return;   // Not empty space to advance the entities on
                            }
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Things to do when a property changed.
        /// </summary>
        /// <param name="propertyName">Name of the property that changed.</param>
        public override void OnPropertyChanged(string propertyName)
        {
            // Does nothing while no node exists or updates are suppressed. Geometry, colour and
            // placement changes rebuild the node, and everything else goes to the base.
            if (m_vrlNode == null || IgnoreVrlUpdate)
            {
                return;
            }

            switch (propertyName)
            {
                case "ItemsPlacement":
                case "Points":
                case "Color":
                case "Line":
                case "ELEMENT_POSITION":
                case "ELEMENT_ROTATION":
                    Recreate();
                    break;
                default:
                    base.OnPropertyChanged(propertyName);
                    break;
            }
        }
    }
    #endregion

    #region BCStorage
    /// <summary>
    /// Storage object
    /// </summary>
    [BusinessClass("ELDENIA.Arena3D.Design.Storage")]
    public class BCStorage : BCHoldingArea
    {
        public const string DATA_CLASS = "Storage";

        /// <summary>
        /// Records the engine control and builds the node without calling the base or requiring a
        /// parent. m_parentVrlID keeps its no-parent value, so storages are not parented here.
        /// </summary>
        public override void CreateVrlNode(Batch batch, int parentID = -32768)
        {
            m_engineControl = batch.EngineControl;
            CreateHoldingArea(batch);
        }

        /// <summary>
        /// Same layout as the seize-area version, but with the storage image state and empty parent
        /// transforms. Line placement still depends on index order from 0.
        /// </summary>
        public void AddEntity(BCEntity ccEntity, int holdingIndex)
        {
            Batch batch = Batch.Instance;
            if (Data.Line != null)
            {
                if (holdingIndex == 0)
                    m_lastFreePosition = 0;
                ccEntity.SetState(batch, "Image¦Storage");
                ChangePositionInLineQueue(batch, holdingIndex, ccEntity, Vector.Empty, Vector.Empty);
            }
            else
            {
                ccEntity.SetState(batch, "Image¦Storage");
                if (holdingIndex < Data.Points.Count)
                {
                    Arena3D.Design.Point wayPoint = Data.Points[holdingIndex];
                    ccEntity.SetPositionInHoldingArea(batch, this.Data.Position + wayPoint.Position, wayPoint.Rotation, Vector.Empty, Vector.Empty);
                }
            }
            batch.Run();
        }

        /// <summary>
        /// Lays out all non-null occupants again from offset 0, with no Shift check. In point mode
        /// it stops once the index passes the last point; in line mode it stops at the first entity
        /// that does not fit.
        /// </summary>
        public void RemoveEntity(Batch batch, ELDENIA.Arena.SimanDataProvider.Queue smQueue)
        {
            m_lastFreePosition = 0;
            for (int i = 0; i < smQueue.Count; i++)
            {
                if (smQueue[i] != null) // There's a NULL entity on the holding line
                {
                    ELDENIA.Arena3D.Design.Entity ent = GetEntityBySimIndex(smQueue[i].Number); // The SimIndex was set in CC when created
                    
                    if (ent != null)
                    {
                        BCEntity ccEntity = (BCEntity)m_sceneObjectManager.GetBClass(ent.ID);
                        if (ccEntity != null)
                        {
                            if (Data.Line == null)
                            {
                                if (i >= Data.Points.Count)
                                    break;
                                ccEntity.SetPositionInHoldingArea(batch, this.Data.Position + Data.Points[i].Position, Data.Points[i].Rotation, Vector.Empty, Vector.Empty);
                            }
                            else
                            {
                                if (!ChangePositionInLineQueue(batch, i, ccEntity, Vector.Empty, Vector.Empty))
                                    return;   // Not empty space to advance the entities on
                            }
                        }
                    }
                }
            }
        }

        public BCStorage(Arena3D.Design.Storage obj) : this(new DataMemberInfo(obj)) { }

        public BCStorage(DataMemberInfo data)
            : base(data)
        {
        }

        /// <summary>
        /// Typed view over UnderlyingData; the cast throws if the object is not a Storage.
        /// </summary>
        new public Arena3D.Design.Storage Data { get { return (Arena3D.Design.Storage)base.UnderlyingData; } }

        #region Storage Editor Functions
        /// <summary>
        /// Add a new <see cref="Arena3D.Design.Storage">Storage</see> to the scene.
        /// </summary>
        /// <param name="historyContext">Window used to display this object.</param>
        /// <param name="bcScene">Scene that this storage will belong to.</param>
        /// <param name="name">New name.</param>
        /// <param name="enforceUniqueValue">Force the object name to be unique?</param>
        /// <param name="position">3D vector for the object's position.</param>
        /// <param name="rotation">3D Vector for the object's rotation.</param>
        /// <param name="scale">Size</param>
        /// <returns>Returns the ID string of the new object or null if the creation was unsuccessful.</returns>
        public static string ActionAdd(
            IActionHistoryContext historyContext,
            BCSceneRoot bcScene,
            string name,
            bool enforceUniqueValue,
            Vector position,
            Vector rotation,
            double scale)
        {
            // Adds a named storage at the given transform as one undoable action and returns its
            // ID.
            Scene scene = bcScene.Data;
            Arena3D.Design.Library library = ((Visualization)scene.Owner).Library;

            #region Compute New Values

            string newName;

            //Resolve new name.
            if (enforceUniqueValue)
            {
                // GetUniqueName receives the scene and the requested name, so the name it produces
                // is unique among that scene's storages.
                newName = PGWStorage.GetUniqueName(scene, name, 1);
            }
            else
            {
                newName = name;
            }

            #endregion

            #region Variables for new scope
            string newObjectID = null;
            // The index and root path are computed before the action runs, from the storage count
            // at that moment; the undo finds the added storage through this path.
            int newObjectIndex = scene.Storages.Count;
            ActionHistoryPath path = PGWStorage.GetRootPath(newObjectIndex);
            #endregion

            // newObjectID stays null unless the do delegate has run and assigned it by the time
            // DoAction returns.
            historyContext.History.DoAction(
                //DO:
                delegate(ActionState s)
                {
                    //If we made it this far, we are safe to go ahead and modify the library.
                    ELDENIA.Arena3D.Design.Storage newStorage = scene.Storages.Add();
                    newStorage.Name = newName;
                    ((SceneNode)newStorage).Position = position.Clone();
                    ((SceneNode)newStorage).Rotation = rotation.Clone();
                    ((SceneNode)newStorage).Scale = scale;

                    // Set test points...
                    newStorage.SetLinePoint(-1).Position.X = -50 * GraphicResourceProvider.ApplicationMeshesScale;

                    //Notify the scene.
                    BCSceneObjectBase newBCStorage = bcScene.AddToSceneObjectManager(newStorage, true);
                    // The new business class is registered with the scene first, and then
                    // listeners are told a new object exists.
                    DataAccess_ObjectModified state = new DataAccess_ObjectModified(newBCStorage, ModificationType.NewObject);
                    CStateServiceProvider.Instance.SetState(state);

                    newObjectID = newStorage.ID;

                    return true;
                },

            //UNDO:
                delegate(ActionState s)
                {
                    try
                    {
                        // The undo resolves the wrapper through the saved path. Any exception, or
                        // a missing wrapper, makes it return false.
                        PGWStorage pgw = (PGWStorage)historyContext.GetContextByRootPath(path);
                        if (pgw != null)
                        {
                            ELDENIA.Arena3D.Design.Storage storage = pgw.Data;
                            // A fresh business class wraps the data before removal so the removal
                            // and parent-refresh notifications can still describe it.
                            BCStorage feStorage = new BCStorage(storage);
                            storage.Remove();
                            feStorage.Status = BusinessClassStatus.Removed;
                            bcScene.RemoveFromSceneObjectManager(feStorage.ID);
                            DataAccess_ObjectModified state = new DataAccess_ObjectModified(feStorage, ModificationType.ObjectRemoved);
                            CStateServiceProvider.Instance.SetState(state);

                            //Reload the entire scene.
                            BCExplorerBase bcExpParent = CDataAccessServiceProvider.Instance.CreateBusinessClass(feStorage.ParentData) as BCExplorerBase;
                            if (bcExpParent != null)
                            {
                                state = new DataAccess_ObjectModified(bcExpParent, ModificationType.ChildrenChanged);
                                CStateServiceProvider.Instance.SetState(state);
                            }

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
        /// Gathers all state needed to rebuild the storage before the do step runs. Point storages
        /// keep the wrapper's Snapshot, and line storages keep the line's position and rotation.
        /// </summary>
        public override bool ActionRemove()
        {
            if (Status != BusinessClassStatus.Ok) return false;

            #region get old values
            ELDENIA.Arena3D.Design.Storage storage = Data;
            Scene scene = (Scene)storage.Owner;
            
            Arena3D.Design.Library library = ((Visualization)scene.Owner).Library;

            string oldName = storage.Name;
            Vector oldPosition = ((SceneNode)storage).Position.Clone();
            Vector oldRotation = ((SceneNode)storage).Rotation.Clone();
            double oldScale = ((SceneNode)storage).Scale;
            bool oldLocked = ((SceneNode)storage).IsLocked;
            int oldColor = storage.Color;

            object oldPoints = null;
            bool oldHasLine = storage.Line != null;
            Vector oldLinePosition = Vector.Empty;
            Vector oldLineRotation = Vector.Empty;
            if (storage.Line == null) {
                oldPoints = ((PGWStorage)PGWObject).Snapshot;
            } else {
                oldLinePosition = storage.Line.Position.Clone();
                oldLineRotation = storage.Line.Rotation.Clone();
            }

            #endregion

            ActionHistoryPath path = PGWObject.GetRootPath();
            // The do step resolves the storage through the path rather than using this instance's
            // data, so it acts on whatever object sits at that path when it runs. Exceptions are
            // swallowed and reported as failure.
            bool ret = History.DoAction(
                //DO:
                delegate(ActionState s)
                {
                    try
                    {
                        PGWStorage pgw = (PGWStorage)GetContextByRootPath(path);
                        if (pgw != null)
                        {
                            ELDENIA.Arena3D.Design.Storage stor = pgw.Data;

                            // The storage is taken out of the scene object manager before its data
                            // is removed.
                            RemoveFromSceneObjectManager(stor);

                            BCStorage feStorage = new BCStorage(stor);
                            stor.Remove();
                            feStorage.Status = BusinessClassStatus.Removed;
                            DataAccess_ObjectModified state = new DataAccess_ObjectModified(feStorage, ModificationType.ObjectRemoved);
                            CStateServiceProvider.Instance.SetState(state);

                            //Reload the entire scene.
                            BCExplorerBase bcExpParent = CDataAccessServiceProvider.Instance.CreateBusinessClass(feStorage.ParentData) as BCExplorerBase;
                            if (bcExpParent != null)
                            {
                                state = new DataAccess_ObjectModified(bcExpParent, ModificationType.ChildrenChanged);
                                CStateServiceProvider.Instance.SetState(state);
                            }

                            //success
                            return true;
                        }
                    }
                    catch { }

                    return false;//failure
                },

            //UNDO:
                delegate(ActionState s)
                {//"UNDO"
                    // The undo appends a new storage, then moves it back to the index parsed from
                    // the path, when that index is in range, so the restored object sits at its
                    // original path.
                    ELDENIA.Arena3D.Design.Storage newStorage = scene.Storages.Add();
                    #region Remove Collision

                    int newObjectIndex = PGWEditorBase.ParseCollectionIndexFromPath(path);
                    if (newObjectIndex > -1 && newObjectIndex < scene.Storages.Count)
                        scene.Storages.Move(newObjectIndex, newStorage);

                    #endregion

                    // Name, transform, lock state and colour are restored from the values captured
                    // before removal.
                    newStorage.Name = oldName;
                    newStorage.Position = oldPosition.Clone();
                    newStorage.Rotation = oldRotation.Clone();
                    newStorage.Scale = oldScale;
                    newStorage.IsLocked = oldLocked;

                    #region Restore Properties
                    newStorage.Color = oldColor;
                    #endregion

                    BCSceneObjectBase feStorage = AddToSceneObjectManager(newStorage, false);
                    
                    // Points are restored through the new wrapper's Snapshot, so the business
                    // class must already be registered. A line is rebuilt by setting line point 0
                    // from the saved position and rotation.
                    if (!oldHasLine) {
                        //force update...
                        ((PGWStorage)feStorage.PGWObject).Snapshot = oldPoints;
                    } else {
                        //explicitly assigned if a line
                        Arena3D.Design.Point linePoint = newStorage.SetLinePoint(0);
                        linePoint.Position = oldLinePosition.Clone();
                        linePoint.Rotation = oldLineRotation.Clone();
                    }

                    // The restored storage is added to the scene before listeners are notified of
                    // the new object.
                    AddToScene(feStorage);

                    DataAccess_ObjectModified state = new DataAccess_ObjectModified(feStorage, ModificationType.NewObject);
                    CStateServiceProvider.Instance.SetState(state);

                    return true;
                }
            );

            return ret;
        }

        #endregion
    }
#endregion
}
