/*
 * Builds the children shown under a second-level scene folder in an explorer tree, choosing what
 * to collect by the folder's type. For most types, GetChildren gets scene objects from the scene
 * object manager and a list of simulation object names from the service provider.
 * UpdateVisualizationObjectBinding marks each object Bound or Unbound by a case-insensitive name
 * match and removes each matched name from the list. Any names left over become proxy objects,
 * which are appended after the scene objects. Stations that share a name, ignoring case, are
 * merged into a station group, and an empty result is returned as null.
 */
using System;
using System.Collections.Generic;
using ELDENIA.Arena;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.DataStore.Engine;
using ELDENIA.Arena.SimanDataProvider;

namespace ELDENIA.Arena.Logic {
    [BusinessClassAttribute("ELDENIA.Arena.Logic.VDCSceneFolderL2")]
    public class BCSceneFolderL2 : BCExplorerBase {
        /// <summary>
        /// May be null, as the one-argument constructor passes null; GetChildren then collects
        /// nothing and returns null.
        /// </summary>
        protected SceneObjectManager m_sceneObjectManager;

        public BCSceneFolderL2(VDCSceneFolderL2 vdc, SceneObjectManager sceneManager)
            : this(new DataMemberInfo(vdc), sceneManager) {
        }

        public BCSceneFolderL2(DataMemberInfo data)
            : this(data, null) {
        }

        public BCSceneFolderL2(DataMemberInfo data, SceneObjectManager sceneManager)
            : base(data.Data) {
            m_sceneObjectManager = sceneManager;
        }

        /// <summary>
        /// Hides the base Data with a typed cast, which throws if the underlying data is not a
        /// VDCSceneFolderL2.
        /// </summary>
        protected new VDCSceneFolderL2 Data {
            get { return (VDCSceneFolderL2)base.Data; }
        }

        /// <summary>
        /// Gets children of the folder 
        /// </summary>
        public override BCExplorerBase[] GetChildren() {
            List<BCExplorerBase> children = new List<BCExplorerBase>();
            // Stays null for Globals and Path, which take no simulation names and create no
            // proxies.
            List<string> simObjects = null;

            if (m_sceneObjectManager != null) {
                switch (Data.Type) {
                    case VDCSceneFolderL2Type.Entities:
                        simObjects = ArenaServiceProvider.Instance.GetSimanObjectNameList(SimanObjectSpace.PicturesList);
                        BCSceneObjectBase[] bcObjs = m_sceneObjectManager.GetEntityTypes();
                        // The binding step removes matched names from simObjects, so proxies below
                        // cover only the unmatched names. For example, names [A, B, C] and scene
                        // objects a and D give a Bound, D Unbound, and proxies for B and C.
                        UpdateVisualizationObjectBinding(simObjects, bcObjs);
                        children.AddRange(bcObjs);

                        // May return null, hence the check before AddRange.
                        BCSimulationProxyObject[] proxyObjs = BCSimulationProxyObject.CreateObjectsFromNames(VDCSimulationObjectType.Entity, simObjects);
                        if (proxyObjs != null) {
                            children.AddRange(proxyObjs);
                        }
                        break;
                    case VDCSceneFolderL2Type.Globals:
                        children.AddRange(m_sceneObjectManager.GetGlobalVariables());
                        break;
                    case VDCSceneFolderL2Type.Queues:
                        simObjects = ArenaServiceProvider.Instance.GetSimanObjectNameList(SimanObjectSpace.QueuesList);
                        bcObjs = m_sceneObjectManager.GetQueues();
                        UpdateVisualizationObjectBinding(simObjects, bcObjs);
                        children.AddRange(bcObjs);
                        proxyObjs = BCSimulationProxyObject.CreateObjectsFromNames(VDCSimulationObjectType.Queue, simObjects);
                        if (proxyObjs != null) {
                            children.AddRange(proxyObjs);
                        }
                        break;

                    case VDCSceneFolderL2Type.Storages:
                        simObjects = ArenaServiceProvider.Instance.GetSimanObjectNameList(SimanObjectSpace.StoragesList);
                        bcObjs = m_sceneObjectManager.GetStorages();
                        UpdateVisualizationObjectBinding(simObjects, bcObjs);
                        children.AddRange(bcObjs);
                        proxyObjs = BCSimulationProxyObject.CreateObjectsFromNames(VDCSimulationObjectType.Storage, simObjects);
                        if (proxyObjs != null) {
                            children.AddRange(proxyObjs);
                        }
                        break;

                    case VDCSceneFolderL2Type.Resources:
                        simObjects = ArenaServiceProvider.Instance.GetSimanObjectNameList(SimanObjectSpace.ResourcesList);
                        bcObjs = m_sceneObjectManager.GetResources();
                        UpdateVisualizationObjectBinding(simObjects, bcObjs);
                        children.AddRange(bcObjs);
                        proxyObjs = BCSimulationProxyObject.CreateObjectsFromNames(VDCSimulationObjectType.Resource, simObjects);
                        if (proxyObjs != null) {
                            children.AddRange(proxyObjs);
                        }
                        break;

                    case VDCSceneFolderL2Type.Path:
                        children.AddRange(m_sceneObjectManager.GetConnectors());
                        break;

                    case VDCSceneFolderL2Type.Stations:
                        simObjects = ArenaServiceProvider.Instance.GetSimanObjectNameList(SimanObjectSpace.StationsList);
                        // Keyed by lowercased name so that stations whose names differ only in
                        // case share one explorer entry.
                        var stationDisplayItems = new Dictionary<string, BCExplorerBase>();
                        bcObjs = m_sceneObjectManager.GetLocations();
                        // The foreach casts each element to BCLocation and throws
                        // InvalidCastException on any other type.
                        foreach (BCLocation bcObj in bcObjs) {
                            string bcName = bcObj.Data.Name.ToLower();
                            bcObj.ResetGroupIndex();
                            // Duplicate stations keep None, because only the first station of each
                            // name reaches the binding call at the else branch.
                            bcObj.SimulationObjectBinding = SimulationObjectBindingType.None;
                            if (stationDisplayItems.ContainsKey(bcName)) {
                                var alreadyPresentBcObj = stationDisplayItems[bcName];
                                if (alreadyPresentBcObj is BCStationGroup) {
                                    //it means that we already have at least 2 stations with the same name
                                    //ad a new item to the station group
                                    ((BCStationGroup)alreadyPresentBcObj).AddItem(bcObj);
                                } else {
                                    //create a new station group.
                                    var stationGroup = BCStationGroup.Create((BCLocation)alreadyPresentBcObj);
                                    stationGroup.AddItem(bcObj);
                                    //make sure that the added item to the explorer is a station ground object
                                    stationDisplayItems[bcName] = stationGroup;
                                }
                            } else {
                                // Only the first station with a given name is matched, and its
                                // name is removed so that no proxy duplicates it.
                                UpdateVisualizationObjectBinding(simObjects, bcObj);
                                stationDisplayItems.Add(bcName, bcObj);
                            }
                        }

                        if (stationDisplayItems.Count > 0) {
                            children.AddRange(stationDisplayItems.Values);
                        }

                        proxyObjs = BCSimulationProxyObject.CreateObjectsFromNames(VDCSimulationObjectType.Station, simObjects);
                        if (proxyObjs != null) {
                            children.AddRange(proxyObjs);
                        }
                        break;
                }
            }

            // Callers get null rather than an empty array when there are no children.
            if (children.Count > 0) {
                return children.ToArray();
            }

            return null;
        }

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

        /// <summary>
        /// Mutates namesList by removing each matched name. The params form lets a single object be
        /// passed, as for stations. If either argument is null, nothing is changed and existing
        /// bindings stay as they are.
        /// </summary>
        private void UpdateVisualizationObjectBinding(List<string> namesList, params BCSceneObjectBase[] bcSceneObjects) {
            if (namesList != null && bcSceneObjects != null) {
                int index;

                foreach (BCSceneObjectBase bcObj in bcSceneObjects) {
                    
                    // FindIndex removes only the first matching name, so a second object with the
                    // same name is Bound only if the list still holds another copy of that name.
                    index = namesList.FindIndex(s => string.Compare(s, bcObj.Name, true) == 0);
                    if (index > -1) {
                        bcObj.SimulationObjectBinding = SimulationObjectBindingType.Bound;
                        namesList.RemoveAt(index);
                    } else {
                        bcObj.SimulationObjectBinding = SimulationObjectBindingType.Unbound;
                    }
                }
            }
        }
    }
}
