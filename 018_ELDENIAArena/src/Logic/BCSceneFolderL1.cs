/*
 * Builds the children of a top-level folder in the scene's editor explorer. GetChildren picks by
 * folder type. The animated and transfer folders get fixed second-level folders, each given the
 * same scene and scene object manager. The other folders filter the manager's business classes
 * through IsInFolder. Without a manager those filtered folders list nothing, and an empty folder
 * reports null children.
 */
using System;
using System.Collections.Generic;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena.Logic {
    /// <summary>
    /// A top folder of the scene's explorer tree. Animation and transfer objects are grouped in
    /// second-level folders by kind; static images, views (the scene's saved cameras) and lights are
    /// listed directly.
    /// </summary>
    [BusinessClassAttribute("ELDENIA.Arena.Logic.VDCSceneFolderL1")]
    public class BCSceneFolderL1 : BCExplorerBase {
        /// <summary>
        /// Source of the scene's business classes for the filtered folders, also passed on to the
        /// second-level folders; null when built by the DataMemberInfo-only constructor.
        /// </summary>
        protected SceneObjectManager m_sceneObjectManager;

        public BCSceneFolderL1(VDCSceneFolderL1 vdc, SceneObjectManager sceneManager)
            : this(new DataMemberInfo(vdc), sceneManager) {
        }

        public BCSceneFolderL1(DataMemberInfo data)
            : this(data, null) {
        }

        public BCSceneFolderL1(DataMemberInfo data, SceneObjectManager sceneManager)
            : base(data.Data) {
            m_sceneObjectManager = sceneManager;
        }

        protected new VDCSceneFolderL1 Data {
            get { return (VDCSceneFolderL1)base.Data; }
        }

        /// <summary>
        /// Animated objects get four second-level folders (entities, globals, resources, queues)
        /// and transfer objects get three (path, stations, storages), in that order.
        /// </summary>
        public override BCExplorerBase[] GetChildren() {
            List<BCExplorerBase> children = new List<BCExplorerBase>();
            switch (Data.Type) {
                case VDCSceneFolderL1Type.AnimatedObjects:
                    AddFolders(children, VDCSceneFolderL2Type.Entities, VDCSceneFolderL2Type.Globals,
                        VDCSceneFolderL2Type.Resources, VDCSceneFolderL2Type.Queues);
                    break;
                case VDCSceneFolderL1Type.TransferObjects:
                    AddFolders(children, VDCSceneFolderL2Type.Path, VDCSceneFolderL2Type.Stations,
                        VDCSceneFolderL2Type.Storages);
                    break;
                default:
                    if (m_sceneObjectManager != null) {
                        foreach (BCSceneObjectBase bc in m_sceneObjectManager.GetBClasses()) {
                            if (IsInFolder(bc))
                                children.Add(bc);
                        }
                    }
                    break;
            }
            // Null rather than an empty array when nothing was added, for example a lights folder
            // of a scene without lights.
            return children.Count > 0 ? children.ToArray() : null;
        }

        private void AddFolders(List<BCExplorerBase> children, params VDCSceneFolderL2Type[] types) {
            foreach (VDCSceneFolderL2Type type in types)
                children.Add(new BCSceneFolderL2(new VDCSceneFolderL2(Data.RelatedDataObject, type), m_sceneObjectManager));
        }

        /// <summary>
        /// Only the static images, views and lights folders accept scene objects; any other type,
        /// including the two grouping types, matches none.
        /// </summary>
        private bool IsInFolder(BCSceneObjectBase bc) {
            switch (Data.Type) {
                case VDCSceneFolderL1Type.StaticObjects:
                    return bc is BCStaticGraphicsObject;
                case VDCSceneFolderL1Type.Views:
                    // The saved views only: the scene's active cameras are held apart from its Cameras.
                    return bc is BCCamera && Data.RelatedDataObject.Cameras[((BCCamera)bc).Data.ID] != null;
                case VDCSceneFolderL1Type.Lights:
                    return bc is BCLight;
                default:
                    return false;
            }
        }

        /// <summary>
        /// A new VDCSceneRoot over the same scene is created each time this is read.
        /// </summary>
        public override IMember ParentData {
            get { return new VDCSceneRoot(Data.RelatedDataObject); }
        }

        /// <summary>
        /// The explorer tool window this folder is shown in.
        /// </summary>
        public override string ExplorerID {
            get {
                return "EditorExplorerToolWindow";
            }
        }

        public override string Type {
            get { return "Folder"; }
        }

        public override string IconKey {
            get {
                return "Folder";
            }
        }
    }
}
