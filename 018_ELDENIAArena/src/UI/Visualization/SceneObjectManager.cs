using System;
using System.Collections.Generic;
using ELDENIA.ADK.UI;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic;
using ELDENIA.Arena3D.Design;
using EngineLibrary;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// Keeps the business classes of one scene window's objects: by data object ID (in the order they
    /// were added, parents before their scene children) and by the engine node ID of their VRL node.
    /// It builds them from the scene's collections, creates their engine nodes and tracks the selection.
    /// </summary>
    public class SceneObjectManager : IDisposable
    {
        private EngineLibraryControl m_engineControl;
        private BCSceneRoot m_sceneRoot;
        private List<BCSceneObjectBase> m_objects = new List<BCSceneObjectBase>();
        private Dictionary<string, BCSceneObjectBase> m_byID = new Dictionary<string, BCSceneObjectBase>();
        private Dictionary<int, BCSceneObjectBase> m_byVrlID = new Dictionary<int, BCSceneObjectBase>();
        private List<BCSceneObjectBase> m_selected = new List<BCSceneObjectBase>();
        private Dictionary<BCSceneObjectBase, BCSceneObjectBase> m_parents = new Dictionary<BCSceneObjectBase, BCSceneObjectBase>();

        /// <summary>
        /// Raised when an object is selected or unselected, with that object.
        /// </summary>
        public event Action<BCSceneObjectBase> SelectedObjectChanged;

        public SceneObjectManager(EngineLibraryControl engineControl, Scene scene)
        {
            m_engineControl = engineControl;
            m_sceneRoot = new BCSceneRoot(new VDCSceneRoot(scene), this);
            m_sceneRoot.InitScene(engineControl);
        }

        public BCSceneRoot Scene
        {
            get { return m_sceneRoot; }
        }

        public BCSceneObjectBase[] SelectedObjects
        {
            get { return m_selected.ToArray(); }
        }

        #region Building the scene

        /// <summary>
        /// Creates the business classes of every object of the scene, without engine nodes.
        /// </summary>
        public void PreBuildEditorScene()
        {
            Scene scene = m_sceneRoot.Data;
            foreach (DSBase obj in GetSceneObjects(scene))
            {
                AddObject(obj);
            }
        }

        /// <summary>
        /// Creates the engine nodes of every object added so far, in the order they were added (a
        /// scene child under its parent's node), and runs the batch.
        /// </summary>
        public void BuildEditorScene()
        {
            Batch batch = Batch.Instance;
            foreach (BCSceneObjectBase bc in m_objects.ToArray())
            {
                if (!m_parents.ContainsKey(bc))
                    CreateVrlWithChildren(batch, bc);
            }
            batch.Run();
        }

        private static IEnumerable<DSBase> GetSceneObjects(Scene scene)
        {
            foreach (DSBase o in scene.Lights) yield return o;
            foreach (DSBase o in scene.Cameras) yield return o;
            foreach (DSBase o in scene.Stations) yield return o;
            foreach (DSBase o in scene.Routes) yield return o;
            foreach (DSBase o in scene.Networks) yield return o;
            foreach (DSBase o in scene.Resources) yield return o;
            foreach (DSBase o in scene.Queues) yield return o;
            foreach (DSBase o in scene.Storages) yield return o;
            foreach (DSBase o in scene.Transporters) yield return o;
            foreach (DSBase o in scene.GlobalVariables) yield return o;
            foreach (DSBase o in scene.EntityTypes) yield return o;
            foreach (DSBase o in scene.StaticGraphicObjects) yield return o;
        }

        /// <summary>
        /// The business class that shows a data object in the scene; null for a kind the scene does
        /// not show.
        /// </summary>
        private static BCSceneObjectBase CreateBClass(DSBase obj)
        {
            if (obj is Camera)
                return ((Camera)obj).Type == CameraType.Ortho ? new BCCameraOrtho((Camera)obj) : new BCCamera((Camera)obj);
            if (obj is ELDENIA.Arena3D.Design.Light)
                return new BCLight((ELDENIA.Arena3D.Design.Light)obj);
            if (obj is Station)
                return new BCLocation((Station)obj);
            if (obj is Route)
                return new BCConnector((Route)obj);
            if (obj is Network)
                return new BCNetwork((Network)obj);
            if (obj is ELDENIA.Arena3D.Design.Resource)
                return new BCResource((ELDENIA.Arena3D.Design.Resource)obj);
            if (obj is ELDENIA.Arena3D.Design.Storage)
                return new BCStorage((ELDENIA.Arena3D.Design.Storage)obj);
            if (obj is ELDENIA.Arena3D.Design.Queue)
                return new BCQueue((ELDENIA.Arena3D.Design.Queue)obj);
            if (obj is ELDENIA.Arena3D.Design.HoldingArea)
                return new BCHoldingArea((ELDENIA.Arena3D.Design.HoldingArea)obj);
            if (obj is ELDENIA.Arena3D.Design.TransporterUnit)
                return new BCTransporterUnit((ELDENIA.Arena3D.Design.TransporterUnit)obj);
            if (obj is ELDENIA.Arena3D.Design.Transporter)
                return new BCTransporter((ELDENIA.Arena3D.Design.Transporter)obj);
            if (obj is GlobalVariable)
                return new BCGlobalVariable((GlobalVariable)obj);
            if (obj is ELDENIA.Arena3D.Design.Entity)
                return new BCEntityType((ELDENIA.Arena3D.Design.Entity)obj);
            if (obj is StaticGraphicsObject)
                return new BCStaticGraphicsObject((StaticGraphicsObject)obj);
            return null;
        }

        #endregion

        #region Adding

        /// <summary>
        /// Creates and keeps the business class of a data object and of its scene children, with no
        /// engine node. Returns the object's business class (the one kept already, when it is known).
        /// </summary>
        public BCSceneObjectBase AddObject(DSBase obj)
        {
            BCSceneObjectBase bc;
            if (m_byID.TryGetValue(obj.ID, out bc))
                return bc;
            bc = CreateBClass(obj);
            if (bc == null)
                return null;
            Keep(bc);
            DSBase[] children = bc.GetSceneChildren();
            if (children != null)
            {
                foreach (DSBase child in children)
                {
                    BCSceneObjectBase childBC = AddObject(child);
                    if (childBC != null)
                        m_parents[childBC] = bc;
                }
            }
            return bc;
        }

        /// <summary>
        /// Adds a data object (and its scene children) and creates their engine nodes.
        /// </summary>
        public BCSceneObjectBase Add_OM_VRL_Object(DSBase obj)
        {
            BCSceneObjectBase bc = AddObject(obj);
            if (bc != null)
            {
                Batch batch = Batch.Instance;
                CreateVrlWithChildren(batch, bc);
                batch.Run();
            }
            return bc;
        }

        /// <summary>
        /// Keeps a business class made by the caller and creates its engine node.
        /// </summary>
        public BCSceneObjectBase Add_OM_VRL_Object(BCSceneObjectBase bc)
        {
            BCSceneObjectBase known;
            if (m_byID.TryGetValue(bc.ID, out known))
                Forget(known);
            Keep(bc);
            Batch batch = Batch.Instance;
            CreateVrlWithChildren(batch, bc);
            batch.Run();
            return bc;
        }

        /// <summary>
        /// Creates the engine node of a kept business class under the node parentVrlID.
        /// </summary>
        public void AddVrlNode(BCSceneObjectBase bc, int parentVrlID)
        {
            Batch batch = Batch.Instance;
            bc.CreateVrlNode(batch, parentVrlID);
            SetVrlId(bc, bc.GetEngID());
            batch.Run();
        }

        /// <summary>
        /// Creates the object's engine node, then those of its scene children under it.
        /// </summary>
        private void CreateVrlWithChildren(Batch batch, BCSceneObjectBase bc)
        {
            bc.CreateVrlNode(batch);
            SetVrlId(bc, bc.GetEngID());
            DSBase[] children = bc.GetSceneChildren();
            if (children != null)
            {
                foreach (DSBase child in children)
                {
                    BCSceneObjectBase childBC = GetBClass(child.ID);
                    if (childBC != null && childBC.GetEngID() < 0)
                    {
                        childBC.CreateVrlNode(batch, bc.GetEngID());
                        SetVrlId(childBC, childBC.GetEngID());
                    }
                }
            }
        }

        private void Keep(BCSceneObjectBase bc)
        {
            bc.SetSceneObjectManagerReference(this);
            bc.SelectedChanged += Object_SelectedChanged;
            m_objects.Add(bc);
            m_byID[bc.ID] = bc;
        }

        #endregion

        #region Engine node IDs

        public void SetVrlId(BCSceneObjectBase bc, int vrlID)
        {
            if (vrlID >= 0)
                m_byVrlID[vrlID] = bc;
        }

        /// <summary>
        /// Re-keys an object whose engine node was made again under a new ID.
        /// </summary>
        public void UpdateVrlNodeID(int oldVrlID, BCSceneObjectBase bc)
        {
            m_byVrlID.Remove(oldVrlID);
            SetVrlId(bc, bc.GetEngID());
        }

        #endregion

        #region Finding

        public bool Contains(string id)
        {
            return id != null && m_byID.ContainsKey(id);
        }

        public BCSceneObjectBase GetBClass(string id)
        {
            BCSceneObjectBase bc;
            if (id != null && m_byID.TryGetValue(id, out bc))
                return bc;
            return null;
        }

        public BCSceneObjectBase GetBClass(int vrlID)
        {
            BCSceneObjectBase bc;
            if (m_byVrlID.TryGetValue(vrlID, out bc))
                return bc;
            return null;
        }

        public BCSceneObjectBase[] GetBClasses()
        {
            return m_objects.ToArray();
        }

        public BCSceneObjectBase[] GetAll()
        {
            return m_objects.ToArray();
        }

        private T[] GetOfType<T>() where T : BCSceneObjectBase
        {
            List<T> list = new List<T>();
            foreach (BCSceneObjectBase bc in m_objects)
            {
                if (bc is T)
                    list.Add((T)bc);
            }
            return list.ToArray();
        }

        public BCSceneObjectBase[] GetEntityTypes()
        {
            return GetOfType<BCEntityType>();
        }

        public BCGlobalVariable[] GetGlobalVariables()
        {
            return GetOfType<BCGlobalVariable>();
        }

        /// <summary>
        /// Queues only: storages and seize areas are holding areas too, but are listed apart.
        /// </summary>
        public BCSceneObjectBase[] GetQueues()
        {
            return m_objects.FindAll(bc => bc is BCQueue).ToArray();
        }

        public BCSceneObjectBase[] GetStorages()
        {
            return GetOfType<BCStorage>();
        }

        public BCSceneObjectBase[] GetResources()
        {
            return GetOfType<BCResource>();
        }

        public BCSceneObjectBase[] GetConnectors()
        {
            return GetOfType<BCConnector>();
        }

        public BCSceneObjectBase[] GetLocations()
        {
            return GetOfType<BCLocation>();
        }

        public BCLight[] GetLights()
        {
            return GetOfType<BCLight>();
        }

        #endregion

        #region Removing

        /// <summary>
        /// Removes an object's engine node and forgets its business class.
        /// </summary>
        public void RemoveObject(string id)
        {
            BCSceneObjectBase bc = GetBClass(id);
            if (bc == null)
                return;
            if (bc.GetEngID() >= 0)
            {
                Batch batch = Batch.Instance;
                bc.RemoveFromScene(batch);
                batch.Run();
            }
            Forget(bc);
        }

        /// <summary>
        /// Removes a data object's business class and those of its scene children.
        /// </summary>
        public void RemoveObjectWithChildren(DSBase obj)
        {
            BCSceneObjectBase bc = GetBClass(obj.ID);
            if (bc == null)
                return;
            DSBase[] children = bc.GetSceneChildren();
            if (children != null)
            {
                foreach (DSBase child in children)
                    RemoveObject(child.ID);
            }
            RemoveObject(obj.ID);
        }

        public void RemoveLightsFromScene()
        {
            foreach (BCLight bc in GetLights())
                RemoveObject(bc.ID);
        }

        /// <summary>
        /// Removes the entities that a run added.
        /// </summary>
        public void RemoveEntitiesFromScene()
        {
            foreach (BCEntity bc in GetOfType<BCEntity>())
                RemoveObject(bc.ID);
        }

        private void Forget(BCSceneObjectBase bc)
        {
            bc.SelectedChanged -= Object_SelectedChanged;
            m_objects.Remove(bc);
            m_byID.Remove(bc.ID);
            int vrlID = bc.GetEngID();
            BCSceneObjectBase known;
            if (m_byVrlID.TryGetValue(vrlID, out known) && known == bc)
                m_byVrlID.Remove(vrlID);
            m_selected.Remove(bc);
            m_parents.Remove(bc);
            bc.Dispose();
        }

        #endregion

        #region Selection

        public void UnselectAll()
        {
            foreach (BCSceneObjectBase bc in m_selected.ToArray())
                bc.Selected = false;
        }

        private void Object_SelectedChanged(BCSceneObjectBase bc)
        {
            if (bc.Selected)
            {
                if (!m_selected.Contains(bc))
                    m_selected.Add(bc);
            }
            else
            {
                m_selected.Remove(bc);
            }
            if (SelectedObjectChanged != null)
                SelectedObjectChanged(bc);
        }

        #endregion

        public void Dispose()
        {
            foreach (BCSceneObjectBase bc in m_objects.ToArray())
                Forget(bc);
        }
    }
}
