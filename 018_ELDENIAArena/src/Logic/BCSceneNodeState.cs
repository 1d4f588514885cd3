using System;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.Arena3D.Design;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena.Logic
{
    /// <summary>
    /// A state of a style class in the style class editor's explorer. A sub-state carries a
    /// segmented name, "state¦sub-state" (e.g. "Image¦Queue"); the first segment groups the sub-states of one state.
    /// </summary>
    [BusinessClass("ELDENIA.Arena3D.Design.SceneNodeState")]
    public class BCSceneNodeState : BCStyleClassObjectBase
    {
        public const char NAME_SEPARATOR = '¦';

        public BCSceneNodeState(SceneNodeState obj)
            : this(new DataMemberInfo(obj))
        {
        }

        public BCSceneNodeState(DataMemberInfo data)
            : base(data)
        {
        }

        public new SceneNodeState Data
        {
            get { return (SceneNodeState)UnderlyingData; }
        }

        /// <summary>
        /// True for a sub-state (a name with a second segment).
        /// </summary>
        public bool IsSegmentedName
        {
            get
            {
                string key, level2;
                SegmentedNameFromFullName(Data.Name, out key, out level2);
                return !string.IsNullOrEmpty(level2);
            }
        }

        public override string IconKey
        {
            get { return "state"; }
        }

        public override IMember ParentData
        {
            get { return Data.Owner as IMember; }
        }

        /// <summary>
        /// The style class editor's root of the state's style class (the context of its open editor).
        /// </summary>
        public BCSceneNodeTemplateRoot TemplateRoot
        {
            get
            {
                foreach (ELDENIA.ADK.UI.Editors.EditorWindow editor in ELDENIA.ADK.UI.Services.EditorWindowsServiceProvider.Instance.EditorWindows)
                    if (editor.DataObject != null && editor.DataObject.UnderlyingData == Data.Owner)
                        return ((BCSceneNodeTemplate)editor.DataObject).GetContextRoot() as BCSceneNodeTemplateRoot;
                return null;
            }
        }

        public override bool IsDeleteEnabled
        {
            get { return IsEditable && TemplateRoot != null; }
        }

        /// <summary>
        /// Edit/Delete of a state in the style class editor's explorer: removed as an undoable action of the editor,
        /// which puts it back with its mesh and animation.
        /// </summary>
        public override bool Delete(DeleteInfo deleteInfo)
        {
            deleteInfo.DirtyStatusHandled = true;
            deleteInfo.DeleteNotificationList = null;
            TemplateRoot.ActionRemoveState(Data.Name, new ELDENIA.Arena.UI.ToolWindows.Visualization.StateParams(Data));
            return true;
        }

        /// <summary>
        /// Splits "state¦sub-state" at the first separator: key "state", level2 "sub-state". A name
        /// with no separator is its own key with an empty level2.
        /// </summary>
        public static void SegmentedNameFromFullName(string fullName, out string key, out string level2)
        {
            int index = fullName == null ? -1 : fullName.IndexOf(NAME_SEPARATOR);
            if (index < 0)
            {
                key = fullName;
                level2 = string.Empty;
            }
            else
            {
                key = fullName.Substring(0, index);
                level2 = fullName.Substring(index + 1);
            }
        }

        /// <summary>
        /// The shown text of a sub-state name segment; the segment itself, as no table renames them.
        /// </summary>
        public static string GetLocalizedL2Name(string level2Name)
        {
            return level2Name;
        }

        /// <summary>
        /// What a style class of the type calls its states: value ranges for global variables,
        /// states otherwise.
        /// </summary>
        public static string GetStateLabelByType(SceneNodeType type)
        {
            switch (type)
            {
                case SceneNodeType.GlobalVariable:
                case SceneNodeType.RangeSceneNodeTemplate:
                    return "Range";
                default:
                    return "State";
            }
        }
    }
}
