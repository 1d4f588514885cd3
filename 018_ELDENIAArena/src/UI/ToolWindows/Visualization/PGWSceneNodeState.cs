using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena3D.Design.Extensions;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
    /// <summary>
    /// Property wrapper of one state of a style class (the style class editor's explorer): its name and
    /// mesh file, and the split of a state into the sub-states the animation knows ("Image¦Queue", ...)
    /// and their merge back into one state, each as one undoable action of the editor's history.
    /// </summary>
    [PropertyWrapperClass("ELDENIA.Arena3D.Design.SceneNodeState")]
    public class PGWSceneNodeState : PGWStyleClassBase
    {
        public const string PROPERTY_FILE = "File";

        private BCSceneNodeState _bcObj;

        public PGWSceneNodeState(BCSceneNodeState bcObj, bool readOnly)
            : base(bcObj, readOnly)
        {
            _bcObj = bcObj;
        }

        [Browsable(false)]
        public SceneNodeState Data { get { return _bcObj.Data; } }

        public override string DisplayName { get { return Data.Name; } }

        [Category("Basic")]
        [ReadOnly(true)]
        public string Name
        {
            get { return Data.Name; }
        }

        /// <summary>
        /// The state's mesh: a library resource name, or a mesh file that is imported into the library.
        /// </summary>
        [Category("Animation")]
        public string File
        {
            get { return Data.Mesh == null || Data.Mesh.ResourceFile == null ? null : Data.Mesh.ResourceFile.Name; }
            set
            {
                ResourceFile file = System.IO.File.Exists(value) ? GraphicResourceProvider.Instance.AddFileToLibrary(value)
                    : ((ELDENIA.Arena3D.Design.Visualization)Data.Root).Library.GraphicResources.GetByName(value);
                if (file == null)
                    return;
                // Undo and redo find the state by its name: a split or merge undone in between puts a new state in its place.
                SceneNodeTemplate template = (SceneNodeTemplate)Data.Owner;
                string name = Data.Name, oldID = Data.Mesh.ResourceFileID, newID = file.ID;
                History.DoAction(s => SetFile(template, name, newID), s => SetFile(template, name, oldID));
            }
        }

        private bool SetFile(SceneNodeTemplate template, string name, string resFileID)
        {
            SceneNodeState state = template.States.GetByArenaName<SceneNodeState>(name);
            if (state == null)
                return false;
            state.Mesh.ResourceFile = ((Library)template.Owner).GraphicResources[resFileID];
            UpdateProperties(state, PROPERTY_FILE, true);
            return true;
        }

        public override void UpdateProperties(SceneNodeState state, string propertyName, bool sendNotification)
        {
            OnRefreshContent();
            if (sendNotification)
                OnPropertyChanged(propertyName);
        }

        /// <summary>
        /// The second name segments of the entity states the animation sets ("Image¦Transfer", ...).
        /// </summary>
        private static List<string> SubStateNames
        {
            get
            {
                List<string> names = new List<string>();
                foreach (string state in BCEntity.SubStateTranslateDict.Values)
                {
                    string key, level2;
                    BCSceneNodeState.SegmentedNameFromFullName(state, out key, out level2);
                    if (!string.IsNullOrEmpty(level2))
                        names.Add(level2);
                }
                return names;
            }
        }

        /// <summary>
        /// Replaces the state by one sub-state per sub-state name, each with the state's mesh and animation.
        /// </summary>
        public override void ActionCreateSubStates()
        {
            BCSceneNodeTemplateRoot root = _bcObj.TemplateRoot;
            string name = Data.Name;
            StateParams stateParams = new StateParams(Data);
            List<string> subStates = SubStateNames.ConvertAll(level2 => name + BCSceneNodeState.NAME_SEPARATOR + level2);
            History.DoAction(
                s => ReplaceStates(root, new List<string> { name }, subStates, subStates.ConvertAll(n => stateParams)),
                s => ReplaceStates(root, subStates, new List<string> { name }, new List<StateParams> { stateParams }));
        }

        /// <summary>
        /// Replaces this sub-state and its siblings by their state, which gets this sub-state's mesh and animation.
        /// </summary>
        public override void ActionMergeSubStates()
        {
            BCSceneNodeTemplateRoot root = _bcObj.TemplateRoot;
            string key, level2;
            BCSceneNodeState.SegmentedNameFromFullName(Data.Name, out key, out level2);
            List<string> siblings = new List<string>();
            List<StateParams> siblingParams = new List<StateParams>();
            foreach (SceneNodeState state in ((SceneNodeTemplate)Data.Owner).States)
            {
                string otherKey, otherLevel2;
                BCSceneNodeState.SegmentedNameFromFullName(state.Name, out otherKey, out otherLevel2);
                if (string.Compare(key, otherKey, true) == 0 && !string.IsNullOrEmpty(otherLevel2))
                {
                    siblings.Add(state.Name);
                    siblingParams.Add(new StateParams(state));
                }
            }
            StateParams stateParams = new StateParams(Data);
            History.DoAction(
                s => ReplaceStates(root, siblings, new List<string> { key }, new List<StateParams> { stateParams }),
                s => ReplaceStates(root, new List<string> { key }, siblings, siblingParams));
        }

        private static bool ReplaceStates(BCSceneNodeTemplateRoot root, List<string> removed, List<string> added, List<StateParams> addedParams)
        {
            for (int i = 0; i < added.Count; i++)
                if (root.AddState(added[i], addedParams[i]) == null)
                    return false;
            foreach (string name in removed)
                root.RemoveState(name);
            root.RefeshChildren();
            return true;
        }
    }
}
