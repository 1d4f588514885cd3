/*
 * Wraps a stored static image of a scene for the scene editor: it builds the rendering node that
 * draws the image, and it adds or removes the image through the editor's action history. Each
 * action pairs a do step and an undo step, and one of them finds the object again through a
 * property-grid root path rather than a captured reference, so it works on whichever instance the
 * other step last created. Each step updates the scene object manager and posts an insert or
 * delete state notification.
 */
using System;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.ToolWindows.Visualization;
using ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic;
using ELDENIA.Arena3D.Design;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena.Logic
{
    /// <summary>
    /// A static 2D image (a bitmap) or 3D image (a mesh) of the scene: shown by a StaticNode, added and
    /// removed as undoable actions.
    /// </summary>
    [BusinessClass("ELDENIA.Arena3D.Design.StaticGraphicsObject")]
    public class BCStaticGraphicsObject : BCSceneObjectBase
    {
        public BCStaticGraphicsObject(StaticGraphicsObject obj) : this(new DataMemberInfo(obj)) { }

        public BCStaticGraphicsObject(DataMemberInfo data)
            : base(data)
        {
        }

        public new StaticGraphicsObject Data
        {
            get { return (StaticGraphicsObject)base.Data; }
        }

        public override void CreateVrlNode(Batch batch, int parentID = -32768)
        {
            // Base setup runs first. The node is then built from the object's name, initialised
            // with its element data and created, and only after that can lock and selection be
            // applied to it.
            base.CreateVrlNode(batch);
            m_vrlNode = new StaticNode(batch, Data.Name);
            m_vrlNode.Init(Data.ToArray());
            m_vrlNode.Create(batch, Data);

            // Lock and selection are pushed only when set, so the new node shows the object's
            // current state.
            if (Data.IsLocked)
                m_vrlNode.SetLock(batch, Data.IsLocked);

            if (Selected)
                m_vrlNode.SetSelected(batch, true);
        }

        public override int SortingPriority
        {
            get { return 5; }
        }

        public override string IconKey
        {
            // Bitmap gives the 2D icon; any other type, such as Mesh, gives the 3D icon.
            get { return Data.Type == ResourceType.Bitmap ? "2dimage" : "3dimage"; }
        }

        public override IMember ParentData
        {
            // A new static-objects folder over the owning scene, which is the folder whose
            // IsInFolder accepts this class.
            get { return new VDCSceneFolderL1((Scene)Data.Owner, VDCSceneFolderL1Type.StaticObjects); }
        }

        /// <summary>
        /// Adds a static image of the type, showing the library resource resFileID (the application's
        /// default image of the type when null), as one undoable action. Returns the new object's ID.
        /// </summary>
        public static string ActionAdd(IActionHistoryContext historyContext, BCSceneRoot bcScene, string name, ResourceType type,
            Vector position, Vector rotation, double scale, string resFileID)
        {
            Scene scene = bcScene.Data;
            Library library = ((ELDENIA.Arena3D.Design.Visualization)scene.Owner).Library;
            // A null resource falls back to the application's default: Static3D for a mesh,
            // Static2D for any other type.
            if (resFileID == null)
                resFileID = GraphicResourceProvider.GetApplicationResourceFileIdByType(type == ResourceType.Mesh ?
                    ApplicationGraphicResourceType.Static3D : ApplicationGraphicResourceType.Static2D);

            string newObjectID = null;
            // The new object is appended, so its collection index is the current count; undo finds
            // it again through this path.
            var path = PGWStaticGraphicObject.GetRootPath(scene.StaticGraphicObjects.Count);

            historyContext.History.DoAction(
                state =>
                {
                    // The resource file is looked up when the step runs, so a redo uses whatever
                    // the library holds at that time.
                    ResourceFile resFile = library.GraphicResources[resFileID];
                    StaticGraphicsObject newObject = scene.StaticGraphicObjects.Add(name, type);
                    if (type == ResourceType.Mesh)
                        newObject.SetElementMesh(0, resFile);
                    else
                        newObject.SetElementBitmap(0, resFile);
                    // Vectors are cloned so the object does not share the caller's instances.
                    newObject.Position = position.Clone();
                    newObject.Rotation = rotation.Clone();
                    newObject.Scale = scale;

                    // The element returned by the manager is the one carried by the insert
                    // notification.
                    BCSceneObjectBase element = bcScene.AddToSceneObjectManager(newObject, true);
                    CStateServiceProvider.Instance.SetState(new DataAccess_ObjectModified(element, ModificationType.Insert));
                    // Captured by the closure and returned after DoAction, so it stays null if the
                    // do step did not run.
                    newObjectID = newObject.ID;
                    return true;
                },
                state =>
                {
                    try
                    {
                        // Any exception, or no context at the path, makes the undo report false.
                        var ctx = (PGWStaticGraphicObject)historyContext.GetContextByRootPath(path);
                        if (ctx != null)
                        {
                            StaticGraphicsObject obj = ctx.Data;
                            var bcObj = new BCStaticGraphicsObject(obj);
                            // The object is taken out of the manager by ID before the document
                            // object is removed; a fresh wrapper marked Deleted carries the delete
                            // notification.
                            bcScene.RemoveFromSceneObjectManager(obj.ID);
                            obj.Remove();
                            bcObj.Status = BusinessClassStatus.Deleted;
                            CStateServiceProvider.Instance.SetState(new DataAccess_ObjectModified(bcObj, ModificationType.Delete));
                            return true;
                        }
                    }
                    catch { }
                    return false;
                });

            return newObjectID;
        }

        /// <summary>
        /// Removes the image as one undoable action; the undo puts it back at its former place in
        /// the scene's list, with its resource, placement and lock.
        /// </summary>
        public override bool ActionRemove()
        {
            // Only an object backed by real data can be removed.
            if (Status != BusinessClassStatus.RealData)
                return false;

            StaticGraphicsObject obj = this.Data;
            Scene scene = (Scene)obj.Owner;
            Library library = ((ELDENIA.Arena3D.Design.Visualization)scene.Owner).Library;
            // Everything needed to rebuild the object is copied now, because the object itself is
            // gone after the do step: name, type, the resource file ID read from the mesh or
            // bitmap element, cloned placement, scale and lock.
            string name = obj.Name;
            ResourceType type = obj.Type;
            string resFileID = type == ResourceType.Mesh ? ((Mesh)obj.Element).ResourceFileID : ((ELDENIA.Arena3D.Design.Bitmap)obj.Element).ResourceFileID;
            var position = obj.Position.Clone();
            var rotation = obj.Rotation.Clone();
            var scale = obj.Scale;
            var locked = obj.IsLocked;
            // Path of this object's current place, which also encodes its collection index.
            var path = PGWObject.GetRootPath();

            return History.DoAction(
                state =>
                {
                    try
                    {
                        // Resolved by path on every run, so a redo removes the object the undo
                        // re-created, not the one captured above.
                        var ctx = (PGWStaticGraphicObject)GetContextByRootPath(path);
                        if (ctx != null)
                        {
                            StaticGraphicsObject obj2 = ctx.Data;
                            RemoveFromSceneObjectManager(obj2);
                            var bcObj = new BCStaticGraphicsObject(obj2);
                            obj2.Remove();
                            bcObj.Status = BusinessClassStatus.Deleted;
                            CStateServiceProvider.Instance.SetState(new DataAccess_ObjectModified(bcObj, ModificationType.Delete));
                            return true;
                        }
                    }
                    catch { }
                    return false;
                },
                state =>
                {
                    StaticGraphicsObject newObject = scene.StaticGraphicObjects.Add(name, type);
                    ResourceFile resFile = library.GraphicResources[resFileID];
                    if (type == ResourceType.Mesh)
                        newObject.SetElementMesh(0, resFile);
                    else
                        newObject.SetElementBitmap(0, resFile);
                    // Add appends, so the object is moved back to its old index. Example: an
                    // object removed from index 1 of 3 is re-added at index 2 and then moved to 1.
                    // An index of -1 or one past the end leaves it last.
                    int i = PGWEditorBase.ParseCollectionIndexFromPath(path);
                    if (i > -1 && i < scene.StaticGraphicObjects.Count)
                        scene.StaticGraphicObjects.Move(i, newObject);
                    newObject.Position = position.Clone();
                    newObject.Rotation = rotation.Clone();
                    newObject.Scale = scale;
                    newObject.IsLocked = locked;
                    AddToSceneObjectManager(newObject, true);
                    CStateServiceProvider.Instance.SetState(new DataAccess_ObjectModified(new BCStaticGraphicsObject(newObject), ModificationType.Insert));
                    return true;
                });
        }
    }
}
