/*
 * Wraps a Transporter data object as an explorer business class and keeps its visual
 * TransporterUnitNode in step with the data. The node is created and edited through Batch
 * operations and always shows the state named by the template's States entry at PreviewStateIndex.
 * Changes to States, StyleClass or Size rebuild the node from scratch. During a rebuild, an
 * attached ride point holding area is detached first and reattached to the new node. In the
 * explorer tree, the transporter's children are its ride point, when present, and a link to its
 * template.
 */
using ELDENIA.Arena3D.Design;
using ELDENIA.ADK.UI.DataAccessVisitors;
using ELDENIA.ADK.UI.HelpVisitors;
using ELDENIA.ADK.UI.Managers;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.RenderClasses;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.Arena.UI;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.ToolWindows.Visualization;
using ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic;
using ELDENIA.ExceptionHandling;
using ELDENIA.DataStore.Common.Util;
using ELDENIA.DataStore.Common;
using ELDENIA.DataStore.Engine;
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using ELDENIA.Arena.UI.Services;
using ELDENIA.Arena.UI.Services.ArenaDocument;
using ELDENIA.Arena.UI.Services.ExceptionHandling;
using ELDENIA.Arena.UI.Visualization;

namespace ELDENIA.Arena.Logic
{
    #region developer-derived classes

    [BusinessClass("ELDENIA.Arena3D.Design.Transporter")]
    public class BCTransporter : BCSimulationObjectBase
    {
        public const string ICON_KEY = "transporter";

        /// <summary>
        /// Builds the node from the transporter's data and then sets the preview state; for
        /// example, PreviewStateIndex 2 shows Template.States[2].Name.
        /// </summary>
        public override void CreateVrlNode(Batch batch, int parentID = int.MinValue)
        {
            base.CreateVrlNode(batch);

            m_vrlNode = new TransporterUnitNode(batch, Data.Name);
            var transporterUnitNode = (TransporterUnitNode) m_vrlNode;
            transporterUnitNode.Init(Data.ToArray(), true);
            m_vrlNode.Create(batch, Data);

            transporterUnitNode.SetState(batch, Data.Template.States[Data.PreviewStateIndex].Name);
        }

        /// <summary>
        /// Returns null when there is no ride point; otherwise fetches the existing business class
        /// from the scene object manager by the ride point's ID, rather than creating a new one.
        /// </summary>
        private BCHoldingArea GetRidePoint()
        {
            var transporter = Data;
            return transporter.RidePoint != null ? (BCHoldingArea)m_sceneObjectManager.GetBClass(transporter.RidePoint.ID) : null;
        }

        /// <summary>
        /// Edit mode is entered first and the preview state is applied afterwards, so the node
        /// shows the chosen state while being edited.
        /// </summary>
        public override void SwitchToEditMode(Batch batch)
        {
            var transporter = Data;
            m_vrlNode.SwitchToEditMode(batch);

            ((TransporterUnitNode)m_vrlNode).SetState(batch, transporter.Template.States[transporter.PreviewStateIndex].Name);
        }
        public override void OnPropertyChanged(String propertyName)
        {
            StructurePropertyChangeDescriptor propertyChangeDescriptor = StructurePropertyChangeDescriptor.FromString(propertyName);

            BCHoldingArea bcRidePoint = null;
            Transporter transporter = Data;

            // This sets the state without a batch. Because "PreviewState" matches none of the
            // rebuild names below, the change also reaches the base handler through the else
            // branch.
            if (propertyChangeDescriptor.Name == "PreviewState")
            {
                ((TransporterUnitNode)m_vrlNode).SetState(transporter.Template.States[transporter.PreviewStateIndex].Name);
            }

            // Only the first dot-separated segment is compared, so both "Size" and "Size.Width"
            // trigger a rebuild.
            if (propertyChangeDescriptor.Name == "States" || propertyChangeDescriptor.Name == "StyleClass" || propertyChangeDescriptor.Name.Split('.')[0] == "Size")
            {
                // batch all the changes for the recreate into one batch
                Batch batch = Batch.Instance;

                // if there is an attached object, break the link to avoid deleting it as well.
                if (transporter.RidePoint != null)
                {
                    // The holding area is looked up before the old node is deleted, so it can be
                    // reattached once the new node has an ID.
                    bcRidePoint = GetRidePoint();
                    bcRidePoint.RemoveParent(batch);
                }

                // Deleting the old node only after the ride point is unlinked keeps the ride point
                // from being removed with it.
                m_vrlNode.Delete(batch);

                m_vrlNode = new TransporterUnitNode(batch, transporter.Name);
                var transporterUnitNode = (TransporterUnitNode)m_vrlNode;
                transporterUnitNode.Init(transporter.ToArray(), true);
                m_vrlNode.Create(batch, transporter);

                transporterUnitNode.SetState(batch, transporter.Template.States[transporter.PreviewStateIndex].Name);

                // The same condition that filled bcRidePoint above is used here, so bcRidePoint is
                // non-null at this point.
                if (transporter.RidePoint != null)
                {
                    bcRidePoint.SetParent(batch, m_vrlNode.ID);
                }

                // Runs the detach, delete, create, state and reattach steps together, in the order
                // they were queued.
                batch.Run();
            }
            else
            {
                base.OnPropertyChanged(propertyName);
            }
        }
        #endregion

        public BCTransporter(Transporter obj)
            : this(new DataMemberInfo(obj))
        {
        }
        public BCTransporter(DataMemberInfo data)
            : base(data)
        {
        }

        public new Transporter Data
        {
            get { return (Transporter)base.Data; }
        }

        /// <summary>
        /// Unlike the base class, this always returns at least one child, the template link, and
        /// the ride point comes first when present.
        /// </summary>
        public override ELDENIA.ADK.UI.BusinessClasses.BCExplorerBase[] GetChildren()
        {
            List<ELDENIA.ADK.UI.BusinessClasses.BCExplorerBase> children = new List<ELDENIA.ADK.UI.BusinessClasses.BCExplorerBase>();

            if (Data.RidePoint != null)
            {
                children.Add(new BCHoldingArea(Data.RidePoint));
            }

            VDCSceneNodeTemplateLink templateLink = new VDCSceneNodeTemplateLink(Data.Template, Data);
            children.Add(new BCSceneNodeTemplateLink(templateLink));

            return children.ToArray();
        }

        /// <summary>
        /// Lower values sit higher in the tree, so transporters appear below objects using the base
        /// priority of 1.
        /// </summary>
        public override int SortingPriority
        {
            get
            {
                return 5;
            }
        }

        public override string IconKey
        {
            get
            {
                return ICON_KEY;
            }
        }

        /// <summary>
        /// A refresh entry is built from ParentData only after the base delete succeeds; if the
        /// created class is not a BCExplorerBase, RefreshList is left unchanged.
        /// </summary>
        public override bool Delete(DeleteInfo deleteInfo)
        {
            var deleted = base.Delete(deleteInfo);

            if (deleted)
            {
                var refresh = CDataAccessServiceProvider.Instance.CreateBusinessClass(this.ParentData) as BCExplorerBase;
                if (refresh != null)
                {
                    deleteInfo.RefreshList = new[] { refresh };
                }
            }

            return deleted;
        }

        #region BCObjBase
        public override IMember ParentData
        {
            get { throw new Exception("Not implemented yet!"); }
        }
        #endregion
    }
}
