/*
 * Represents a named group of station locations as a node in the editor explorer tree, wrapping a
 * VDCStationGroup data object. Create builds the group from its first station, taking the name,
 * scene and binding state from it, and later stations join through AddItem, which numbers each one
 * and links it back to the group. GetChildren exposes the stations in insertion order, and
 * ParentData places the group under the scene's Stations folder. The prefix icon and tooltip flag
 * a group whose binding is Unbound, and dragging and editability both depend on the simulation
 * being stopped.
 */
using System;
using System.Collections.Generic;
using ELDENIA.DataStore.Common;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena.Logic
{
    [ELDENIA.ADK.UI.Registration.BusinessClass("ELDENIA.Arena.Logic.VDCStationGroup")]
    public class BCStationGroup : ELDENIA.ADK.UI.BusinessClasses.BCExplorerBase, ELDENIA.ADK.UI.IDataSourceItem
    {
        public const String ICON_KEY_GROUP = "station_group";

        /// <summary>
        /// Stations in the order they were added, so each one's position here matches the 1-based
        /// GroupIndex it receives.
        /// </summary>
        private List<BCLocation> m_StationsList;
        /// <summary>
        /// Set only by Create, so a group built directly through a constructor keeps it null and
        /// ParentData returns null.
        /// </summary>
        private Arena3D.Design.Scene _scene;
        private SimulationObjectBindingType m_SimulationObjectBinding;

        public BCStationGroup(VDCStationGroup obj)
            : this(new ADK.UI.DataMemberInfo(obj))
        {
        }

        public BCStationGroup(ADK.UI.DataMemberInfo data)
            : base(data.Data)
        {
            m_StationsList = new List<BCLocation>();
        }

        /// <summary>
        /// The group takes the first station's name, and the station's data owner must be a Scene
        /// or the cast throws.
        /// </summary>
        public static BCStationGroup Create(BCLocation firstItem)
        {
            VDCStationGroup stationGroupBase = new VDCStationGroup(firstItem.Name);
            BCStationGroup newStationsGroup = new BCStationGroup(stationGroupBase);
            newStationsGroup.AddItem(firstItem);
            newStationsGroup._scene = (ELDENIA.Arena3D.Design.Scene)firstItem.Data.Owner;

            newStationsGroup.SimulationObjectBinding = firstItem.SimulationObjectBinding;

            return newStationsGroup;
        }

        public new VDCStationGroup Data
        {
            get { return (VDCStationGroup)base.Data; }
        }

        public SimulationObjectBindingType SimulationObjectBinding
        {
            get { return m_SimulationObjectBinding; }
            set { m_SimulationObjectBinding = value; }
        }

        public override string Name
        {
            get
            {
                return Data.Name;
            }
        }

        public override int SortingPriority
        {
            get
            {
                return 1;
            }
        }

        public override string PrefixIconKey
        {
            get
            {
                // Any binding other than Unbound shows no prefix icon, and the tooltip below
                // follows the same test.
                if (m_SimulationObjectBinding == SimulationObjectBindingType.Unbound)
                {
                    return "PrefixInvalidIdentity";
                }
                return null;
            }
        }

        public override string PrefixIconToolTip
        {
            get
            {
                if (m_SimulationObjectBinding == SimulationObjectBindingType.Unbound)
                {
                    return "Binding to related simulation is broken. Update the object name to fix the binding.";
                }
                return null;
            }
        }

        public void AddItem(BCLocation station)
        {
            // Computed before the Add so that the first station gets 1, the second 2, and so on.
            int itemCount = m_StationsList.Count + 1;

            m_StationsList.Add(station);

            station.GroupIndex = itemCount;
            // Sets the back reference from the station to this group.
            station.Group = this;
        }

        public override ELDENIA.ADK.UI.BusinessClasses.BCExplorerBase[] GetChildren()
        {
            return m_StationsList.ToArray();
        }

        public override string ExplorerID
        {
            get { return "EditorExplorerToolWindow"; }
        }

        public override string IconKey
        {
            get { return ICON_KEY_GROUP; }
        }

        protected virtual bool IsEditable
        {
            get 
            {
                // True only when the document is in Editable mode and the simulation is stopped.
                return GetEditMode(ELDENIA.ADK.UI.Services.CDataAccessServiceProvider.Instance.DocumentPort.DocumentEditMode) == ADK.UI.EditMode.Editable &&
                       ELDENIA.Arena.UI.Services.Visualization.ArenaServiceProvider.Instance.IsSimulationStopped();
            }
        }

        public override ELDENIA.DataStore.Engine.IMember ParentData
        {
            get 
            {
                if (_scene != null)
                {
                    // A new folder object is built on every read.
                    return new VDCSceneFolderL2(_scene, VDCSceneFolderL2Type.Stations);
                }
                else
                {
                    return null;
                }
            }
        }

        public ADK.UI.DataItem CreateDataItem()
        {
            // Create proxy object

            VDCSimulationProxyObject proxy = new VDCSimulationProxyObject(VDCSimulationObjectType.Station, Data.Name);
            // Builds a Station-type proxy carrying the group's name and lets its business object
            // produce the data item.
            BCSimulationProxyObject business = new BCSimulationProxyObject(proxy);

            return business.CreateDataItem();
        }

        #region IDataSourceItem Members

        public System.Windows.Forms.DragDropEffects GetSourceEffects()
        {
            // Moving is allowed only while the simulation is stopped; otherwise no drop effect is
            // offered.
            if (ELDENIA.Arena.UI.Services.Visualization.ArenaServiceProvider.Instance.IsSimulationStopped())
            {
                return System.Windows.Forms.DragDropEffects.Move;
            }
            else
            {
                return System.Windows.Forms.DragDropEffects.None;
            }
        }

        #endregion
    }
}
