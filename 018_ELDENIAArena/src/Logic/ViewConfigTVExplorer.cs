using System;
using System.Collections.Generic;
using ELDENIA.ADK;
using ELDENIA.ADK.Modules;
using ELDENIA.ADK.Utility;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Editors;
using ELDENIA.ADK.UI.Logging;
using ELDENIA.ADK.UI.Navigation;
using ELDENIA.ADK.UI.PropertyGrid;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.VirtualDataClasses;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena.UI.Controls.PropertyGrid;
using ELDENIA.Arena3D.Design;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena.Logic
{
    /// <summary>
    /// Virtual data class representing the root of the sub
    /// tree of all view configuration business classes in
    /// the document explorer.
    /// </summary>
    public class VDCViewConfigRoot : VirtualDataClass
    {
        private DisplayList m_list;

        public VDCViewConfigRoot(ViewConfig config)
            : base(config)
        {
            m_ID = String.Format("{0}_VIEW_CONFIG", config.ID);
            m_IsValid = true;
            m_list = DisplayList.UNSET;
        }
        public override string Name
        {
            get { return "Views Config"; }
        }

        public ViewConfig RelatedDataObject
        {
            get { return base.RelatedDataObject as ViewConfig; }
        }

        public DisplayList List
        {
            get { return m_list; }
            set { m_list = value; }
        }
    }

    public class VDCSceneNodeStateGroup : VirtualDataClass
    {
        #region data members
        protected string                    m_Name;
        private List<SceneNodeState>    m_Children;
        #endregion // data members

        public VDCSceneNodeStateGroup(string name, params SceneNodeState[] childStates)
            : base(null)
        {
            if (childStates == null || childStates.Length < 1)
            {
                // An empty or null array is rejected because the owner, and with it the group ID,
                // is taken from the first state.
                throw new NullReferenceException("Input array cannot be empty");
            }

            // All children are assumed to share the first state's owner; later states are not
            // checked.
            m_RelatedDataObject         = childStates[0].Owner;
            m_Name                      = name;
            m_RelatedDataObjectID       = ((IMember)m_RelatedDataObject).ID;
            // The ID is fixed here from the owner ID and group name, so two groups with the same
            // name under one template get the same ID.
            m_ID                        = GetSceneNodeStateGroupID(m_RelatedDataObjectID, m_Name);
            m_IsValid                   = true;

            m_Children                  = new List<SceneNodeState>();
            m_Children.AddRange(childStates);
        }

        public static string GetSceneNodeStateGroupID(string sceneNodeTemplateID, string groupName)
        {
            return string.Format("{0}_GROUP_{1}",sceneNodeTemplateID,groupName);
        }

        /// <summary>
        /// Intentionally empty so the base class does not overwrite the ID computed in the
        /// constructor.
        /// </summary>
        protected override void InitVirtualDataClassID()
        {
            //leave the ID as it was set in the Constructor!
        }

        #region properties
        public override string Name
        {
            get { return m_Name; }
        }

        public SceneNodeTemplate RelatedDataObject
        {
            get { return base.RelatedDataObject as SceneNodeTemplate; }
        }
        #endregion // properties

        public void AddChild(SceneNodeState state)
        {
            m_Children.Add(state);
        }

        public SceneNodeState[] Children
        {
            // Returns a copy, so callers cannot change the group's list except through AddChild.
            get { return m_Children.ToArray(); }
        }
    }

    [BusinessClass("ELDENIA.Arena3D.Design.ViewConfig")]
    public class BCViewConfig : BCExplorerBase, IProjectValidation
    {
        public BCViewConfig(ViewConfig obj)
            : this(new DataMemberInfo(obj))
        {
        }

        public BCViewConfig(DataMemberInfo data)
            : base(data.Data)
        {
        }


        public ViewConfig Data
        {
            get { return (ViewConfig)(object)base.Data; }
        }

        public override string Name
        {
            get { return "Views Config"; }
        }

        public override BCExplorerBase[] GetChildren()
        {
            return null;
        }

        public override BCExplorerRootBase GetContextRoot()
        {
            // Use virtual data class.
            VDCViewConfigRoot vdc = new VDCViewConfigRoot(Data);

            // Return root business class.
            return new BCViewConfigRoot(vdc);
        }

        public override string ExplorerID
        {
            get { return "DocumentExplorerToolWindow"; }
        }

        #region BusinessClassContext Region
        public override string IconKey
        {
            get
            {
                return "configuration";
            }
        }

        public override int SortingPriority
        {
            get { return 10000; }
        }
        #endregion

        /// <summary>
        /// Make sure the base camera has been assigned
        /// </summary>
        private bool ValidatePanelAssignment(Panel panel)
        {
            bool result = true;
            // A panel with no component counts as an unassigned camera and fails the whole layout.
            if (panel==null || panel.Component == null)
                result = false;
            else
                if (panel.Component is Container)
                {
                    // Both halves of a split container are always checked; a Container is valid
                    // only if every leaf panel has a component.
                    result &= ValidatePanelAssignment(((Container)panel.Component).Panel1);
                    result &= ValidatePanelAssignment(((Container)panel.Component).Panel2);
                }
            return result;
        }

        /// <summary>
        /// Validate the design and add results to the
        /// provided list of task list items
        /// </summary>
        /// <param name="scope">The scope to limit potentially expensive checks</param>
        /// <param name="items">The list inside which to add results</param>
        /// <returns>True if validation completes successfully.
        /// Design errors are reported in the task list and not a bool result.</returns>
        public bool ValidateDesign(ELDENIA.Arena.UI.Visualization.ProjectValidationScope scope,
            ref List<TaskListItemBase> items)
        {
            // The result is always true; problems are reported as warnings in the list, not
            // through the return value.
            bool result = true;
            // incorrect camera assignment.
            if ((scope == ProjectValidationScope.Manual
                || ((Scene)(object)Data.Owner).AutoStart)
                && !ValidatePanelAssignment(Data.Layout))
            {
                NavigationInfo navInfo = new NavigationInfo(ID,
                    NavigationFailureRule.ShowErrorMessage);

                items.Add(ValidationHelper.CreateWarning(
                    navInfo,
                    "W_VIEWCONFIG_UNASSIGNED_CAMERA_0"));
            }
            return result;
        }

        /// <summary>
        /// Any cleanup for runtime
        /// For Arena, it should close any editors
        /// for this view configuration BC
        /// </summary>
        public bool ValidateRuntime(ref List<TaskListItemBase> items)
        {
            //close any open editors
            //we don't want them open at runtime
            IEditorWindowsService service = EditorWindowsServiceProvider.Instance;
            // Iterating backwards keeps the remaining indices valid if closing an editor removes
            // it from the collection.
            for (int i = service.EditorWindows.Count - 1; i >= 0; i--)
            {
                EditorWindow editor = service.EditorWindows[i];
                // Editors with no data object are skipped; the others are cast to BCBase and
                // matched by ID, so every editor for this configuration is closed.
                if ((editor.DataObject != null) &&
                    (((BCBase)editor.DataObject).ID == this.ID))
                {
                    editor.CloseEditor(false);
                }
            }
            return true;
        }
    }
}
