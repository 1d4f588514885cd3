/*
 * Wraps one scene node template as the root node of an editor explorer tree and manages the states
 * under it. The constructor reads the template from the editor root data and builds a dictionary
 * of state wrappers. GetChildren, the indexer and the All* properties read that dictionary, and
 * RefeshChildren rebuilds it from the model. AddState and RemoveState change the model and the
 * dictionary together and publish a modification through the state service. ActionAddState and
 * ActionRemoveState wrap those two as undoable history actions that also refresh the toolbox, and
 * CreateDefaultName picks a free name for a dropped toolbox item.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.Arena3D.Design;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.Services;
using ELDENIA.DataStore.Common.Properties;

namespace ELDENIA.Arena.Logic
{
    [BusinessClass("ELDENIA.Arena.Logic.VDCStyleClassEditorRoot")]
    public class BCSceneNodeTemplateRoot : BCExplorerRootBase
    {
        /// <summary>
        /// Raised by RefeshChildren after the dictionary has been rebuilt, with this root as the
        /// argument, so handlers can read the new children.
        /// </summary>
        public event Action<BCSceneNodeTemplateRoot> ChildrenRefreshed;

        /// <summary>
        /// Wraps the editor root in a DataMemberInfo and defers to the main constructor.
        /// </summary>
        public BCSceneNodeTemplateRoot(VDCStyleClassEditorRoot obj)
            : this(new DataMemberInfo(obj))
        {

        }

        /// <summary>
        /// data.Data must be a VDCStyleClassEditorRoot, because it is cast to one to reach the
        /// template; any other object throws an InvalidCastException here.
        /// </summary>
        public BCSceneNodeTemplateRoot(DataMemberInfo data)
            : base(data.Data)
        {
            // Get model data storage
            _data = ((VDCStyleClassEditorRoot)data.Data).RelatedDataObject;

            // Create states container
            m_StatesDict = new Dictionary<String, BCStyleClassObjectBase>();
            InitDictionary();
        }

        /// <summary>
        /// Fills m_StatesDict with one wrapper per top-level state, each given the editor root's
        /// history context. Only entity templates group states: each state name is split into key
        /// and group, states with an empty group stay standalone, and the rest are merged into one
        /// group wrapper per key, compared case-insensitively. Other template types get one wrapper
        /// per state. Entries are added, not replaced, so the dictionary must be empty on entry,
        /// which is why RefeshChildren clears it first.
        /// </summary>
        private void InitDictionary()
        {
            BCStyleClassObjectBase state = null;
            IActionHistoryContext historyContext =
                                ((VDCStyleClassEditorRoot)UnderlyingData).HistoryContext;
            if (_data.Type == SceneNodeType.Entity)
            {
                Dictionary<String, BCSceneNodeStateGroup> tmpGroups = new Dictionary<string, BCSceneNodeStateGroup>();
                foreach (SceneNodeState item in _data.States)
                {
                    string key, group;
                    BCSceneNodeState.SegmentedNameFromFullName(item.Name, out key, out group);
                    if (string.IsNullOrEmpty(group))
                    {
                        state = new BCSceneNodeState(item);
                        state.SetHistoryContext(historyContext);
                        m_StatesDict.Add(state.ID, state);
                    }
                    else
                    {
                        // Upper-casing puts keys such as "Walk" and "WALK" into one group; the
                        // group keeps the spelling of the first key seen.
                        string upperKey = key.ToUpper();
                        if (tmpGroups.ContainsKey(upperKey))
                        {
                            // Later members are appended to the group's data rather than getting
                            // their own dictionary entry, so only the group appears at top level.
                            tmpGroups[upperKey].Data.AddChild(item);
                        }
                        else
                        {
                            // The group data is created already holding its first member, so a
                            // group never starts empty.
                            VDCSceneNodeStateGroup groupData = new VDCSceneNodeStateGroup(key, new SceneNodeState[] { item });
                            state = new BCSceneNodeStateGroup(groupData);
                            state.SetHistoryContext(historyContext);
                            tmpGroups.Add(upperKey, (BCSceneNodeStateGroup)state);
                            m_StatesDict.Add(state.ID, state);
                        }
                    }
                }
            }
            else
            {
                foreach (SceneNodeState item in _data.States)
                {
                    state = new BCSceneNodeState(item);
                    state.SetHistoryContext(historyContext);
                    m_StatesDict.Add(state.ID, state);
                }
            }
        }

        /// <summary>
        /// Discards all wrappers and rebuilds them from the model's current states, then raises
        /// ChildrenRefreshed; raising it last means handlers see the rebuilt set.
        /// </summary>
        public void RefeshChildren()
        {
            m_StatesDict.Clear();
            InitDictionary();
            OnChildrenRefreshed();
        }

        protected virtual void OnChildrenRefreshed()
        {
            if (this.ChildrenRefreshed != null)
            {
                this.ChildrenRefreshed(this);
            }
        }

        /// <summary>
        /// Takes the ID from the editor root's RelatedDataObjectID and marks the node Local; if
        /// reading it throws, the exception is swallowed, the status becomes Borken and the ID is
        /// null.
        /// </summary>
        protected override string InitBCBaseID()
        {
            this.Status = BusinessClassStatus.Local;
            try
            {
                return ((VDCStyleClassEditorRoot)UnderlyingData).RelatedDataObjectID;
            }
            catch
            {
                this.Status = BusinessClassStatus.Borken;
            }

            return null;
        }
        public SceneNodeTemplate Data
        {
            get
            {
                return _data;
            }
        }

        private ELDENIA.Arena.UI.ToolWindows.Visualization.PGWSceneNodeTemplateRoot m_pgw = null;
        /// <summary>
        /// Fetched from PropertyEditor on first access and cached; its read-only flag is set from
        /// the two Edgtr.Inst flags only at that moment, so later changes to those flags do not
        /// reach the cached object.
        /// </summary>
        public Arena.UI.ToolWindows.Visualization.PGWSceneNodeTemplateRoot PGWObject
        {
            get
            {
                if (m_pgw == null)
                {
                    m_pgw = (ELDENIA.Arena.UI.ToolWindows.Visualization.PGWSceneNodeTemplateRoot)PropertyEditor;
                    m_pgw.IsReadOnly = ELDENIA.Edgtr.Inst.Bed || ELDENIA.Edgtr.Inst.Red;
                }
                return m_pgw;
            }
        }

        public override IconDisplayFormat IconFormat
        {
            get { return IconDisplayFormat.ImageList16; }
        }

        /// <summary>
        /// Returns only top-level entries, meaning standalone states and groups, in the
        /// dictionary's enumeration order, and null instead of an empty array when there are none.
        /// </summary>
        public override BCExplorerBase[] GetChildren()
        {
            if (m_StatesDict.Count > 0)
            {
                return this.m_StatesDict.Values.ToArray();
            }
            return null;
        }

        public override System.Collections.IComparer Comparer
        {
            get
            {
                return null;
            }
        }

        public override string ExplorerID
        {
            get
            {
                return "EditorExplorerToolWindow";
            }
        }

        public override string IconKey
        {
            get
            {
                // For example, GlobalVariable gives "globalvariabletemplate".
                // Default templates use the black-and-white picture registered under that key.
                string _iKey = this._data.Type.ToString().ToLower() + "template";

                if (this._data.IsDefault)
                {
                    return GraphicsServiceProvider.Instance.GetBWPictureItem(_iKey).Key;
                }
                else
                {
                    return _iKey;
                }
            }
        }

        /// <summary>
        /// True only when GetEditMode resolves the document's current edit mode to ReadWrite, so a
        /// default template is never editable.
        /// </summary>
        public bool IsEditable
        {
            get
            {
                return
                    GetEditMode(CDataAccessServiceProvider.Instance.DocumentPort.DocumentEditMode) == EditMode.ReadWrite;
            }
        }

        /// <summary>
        /// Default templates are forced read-only whatever the document mode; all other templates
        /// defer to the base rule.
        /// </summary>
        public override EditMode GetEditMode(EditMode documentEditMode)
        {
            if (this._data.IsDefault)
            {
                return EditMode.ReadOnly;
            }

            return base.GetEditMode(documentEditMode);
        }

        /// <summary>
        /// Builds the "Style Class" toolbox group only when one of the two Edgtr.Inst flags is set.
        /// Global variables get a single Trigger Value item. Resource templates get an item for
        /// each of Idle, Busy, Inactive and Failed not yet used as a state name, plus User Defined.
        /// Entity templates add nothing, so the empty group is dropped and null is returned.
        /// </summary>
        public override ToolboxGroup[] GetToolboxGroups()
        {
            if (ELDENIA.Edgtr.Inst.Sedu || ELDENIA.Edgtr.Inst.Nied)
            {
                GraphicsServiceProvider graphics = GraphicsServiceProvider.Instance;

                ToolboxGroup _group = new ToolboxGroup("Style Class");
                switch (this._data.Type)
                {
                    case SceneNodeType.GlobalVariable:
                        _group.Items.Add(new ToolboxItem("Trigger Value", graphics.GetPictureIndex("state"),
                            new ToolboxType("GlobalVariableTrigger", 100, 20)));
                        break;
                    case SceneNodeType.Resource:
                        List<String> states = new List<string>();
                        // Example: with states Idle and Busy present, Inactive and Failed remain,
                        // giving "Inactive State", "Failed State" and then "User Defined State".
                        // The name match is case-sensitive, so a state named "idle" does not hide
                        // the Idle item.
                        states.AddRange(new string[] { "Idle", "Busy", "Inactive", "Failed" });
                        foreach (SceneNodeState state in Data.States)
                        {
                            string name = state.Name;
                            if (states.Contains(name))
                                states.Remove(name);
                        }

                        if (states.Count > 0)
                        {
                            foreach (string state in states)
                            {
                                var typeName = GetResourceStateToolboxTypeByName(state);
                                _group.Items.Add(new ToolboxItem(String.Format("{0} State", state),
                                    graphics.GetPictureIndex("state"),
                                    new ToolboxType(typeName, 100, 20)));
                            }
                        }

                        // User Defined is offered regardless of existing states; CreateDefaultName
                        // numbers repeated names.
                        _group.Items.Add(new ToolboxItem(String.Format("{0} State", "User Defined"),
                                    graphics.GetPictureIndex("state"),
                                    new ToolboxType("ResourceUserDefined", 100, 20)));
                        break;

                    case SceneNodeType.Entity:
                        break;
                }

                _group.Expanded = true;

                if (_group.Items.Count > 0)
                {
                    return new ToolboxGroup[] { _group };
                }
                return null;
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Maps a standard resource state name to its toolbox type, and any other name to
        /// ResourceUserDefined. For the four standard names it is the inverse of
        /// GetResourceStateNameByToolboxType.
        /// </summary>
        private string GetResourceStateToolboxTypeByName(string name)
        {
            switch (name)
            {
                case "Idle":
                    return "ResourceIdle";
                case "Busy":
                    return "ResourceBusy";
                case "Inactive":
                    return "ResourceInactive";
                case "Failed":
                    return "ResourceFailed";

                default:
                    return "ResourceUserDefined";
            }
        }

        /// <summary>
        /// Maps a toolbox type back to a state name; any unknown type, including
        /// ResourceUserDefined, gives "User Defined".
        /// </summary>
        private string GetResourceStateNameByToolboxType(string name)
        {
            switch (name)
            {
                case "ResourceIdle":
                    return "Idle";
                case "ResourceBusy":
                    return "Busy";
                case "ResourceInactive":
                    return "Inactive";
                case "ResourceFailed":
                    return "Failed";

                default:
                    return "User Defined";
            }
        }

        /// <summary>
        /// Looks up a top-level entry by exact ID through the dictionary, then falls back to a
        /// case-insensitive ID match over the members of every group. Returns null when neither
        /// matches, including when there are no states.
        /// </summary>
        public BCStyleClassObjectBase this[string id]
        {
            get
            {
                if (m_StatesDict.ContainsKey(id))
                {
                    return m_StatesDict[id];
                }
                else
                {
                    // Null when there are no states at all, so it is checked before the loop.
                    BCSceneNodeStateGroup[] groups = this.AllGroupStates;
                    if (groups != null)
                    {
                        foreach (BCSceneNodeStateGroup group in groups)
                        {
                            foreach (BCSceneNodeState state in group.GetChildren())
                            {
                                if (string.Compare(id, state.ID, true) == 0)
                                {
                                    return state;
                                }
                            }
                        }
                    }
                }

                return null;
            }
        }

        /// <summary>
        /// Flattens the tree in display order: each top-level entry is followed directly by its
        /// members if it is a group, so groups appear alongside their members. Null when there are
        /// no states.
        /// </summary>
        public BCStyleClassObjectBase[] AllStates
        {
            get
            {
                if (m_StatesDict.Count > 0)
                {
                    BCStyleClassObjectBase[] states = this.m_StatesDict.Values.ToArray();

                    List<BCStyleClassObjectBase> allStates = new List<BCStyleClassObjectBase>();
                    for (int i = 0; i < states.Length; ++i)
                    {
                        allStates.Add(states[i]);
                        if (states[i] is BCSceneNodeStateGroup)
                        {
                            allStates.AddRange((BCSceneNodeState[])((BCSceneNodeStateGroup)states[i]).GetChildren());
                        }
                    }

                    return allStates.ToArray();
                }
                return null;
            }
        }

        /// <summary>
        /// Like AllStates but leaves out the group wrappers, returning only individual states,
        /// whether standalone or grouped. Null when there are no states.
        /// </summary>
        public BCSceneNodeState[] AllSingleStates
        {
            get
            {
                if (m_StatesDict.Count > 0)
                {
                    BCStyleClassObjectBase[] states = this.m_StatesDict.Values.ToArray();

                    List<BCSceneNodeState> allStates = new List<BCSceneNodeState>();
                    for (int i = 0; i < states.Length; ++i)
                    {
                        if (states[i] is BCSceneNodeState)
                        {
                            allStates.Add((BCSceneNodeState)states[i]);
                        }
                        else if (states[i] is BCSceneNodeStateGroup)
                        {
                            allStates.AddRange((BCSceneNodeState[])((BCSceneNodeStateGroup)states[i]).GetChildren());
                        }
                    }

                    return allStates.ToArray();
                }
                return null;
            }
        }

        /// <summary>
        /// Only the group wrappers. An empty array means states exist but none are grouped, while
        /// null means there are no states at all.
        /// </summary>
        public BCSceneNodeStateGroup[] AllGroupStates
        {
            get
            {
                if (m_StatesDict.Count > 0)
                {
                    BCStyleClassObjectBase[] states = this.m_StatesDict.Values.ToArray();

                    List<BCSceneNodeStateGroup> allStates = new List<BCSceneNodeStateGroup>();
                    for (int i = 0; i < states.Length; ++i)
                    {
                        if (states[i] is BCSceneNodeStateGroup)
                        {
                            allStates.Add((BCSceneNodeStateGroup)states[i]);
                        }
                    }

                    return allStates.ToArray();
                }
                return null;
            }
        }

        /// <summary>
        /// Picks a state name not yet in use for a new toolbox item. Global variables start from
        /// the text of a default trigger value; if that is taken, the value switches to the fixed
        /// type and counts 0, 1, 2 and up until its text is free. Resource templates start from the
        /// state name for the toolbox type and, if it is not unique, append " 1", " 2" and so on.
        /// Entity templates get null.
        /// </summary>
        public string CreateDefaultName(string toolboxItem)
        {
            string name = null;

            switch (this._data.Type)
            {
                case SceneNodeType.GlobalVariable:
                    List<String> names = new List<string>();
                    foreach (SceneNodeState item in _data.States)
                    {
                        names.Add(item.Name);
                    }

                    ELDENIA.Arena.UI.ToolWindows.Visualization.TriggerValue _tv =
                        new Arena.UI.ToolWindows.Visualization.TriggerValue(Arena.UI.ToolWindows.Visualization.TriggerValueType.Default.ToString());

                    string tvs = _tv.ToString();

                    // List.Contains compares exactly, so this uniqueness check is case-sensitive.
                    if (!names.Contains(tvs))
                    {
                        name = tvs;
                    }
                    else
                    {
                        int i = 0;
                        _tv.Type = Arena.UI.ToolWindows.Visualization.TriggerValueType.Fixed;
                        _tv.Value = i.ToString();
                        while (names.Contains(_tv.ToString()))
                        {
                            _tv.Value = (++i).ToString();
                        }

                        name = _tv.ToString();
                    }
                    break;
                case SceneNodeType.Resource:
                    // Example: toolboxItem "ResourceBusy" gives "Busy"; if a state already uses
                    // it, the loop tries "Busy 1", then "Busy 2", and stops at the first unique
                    // one.
                    string res = GetResourceStateNameByToolboxType(toolboxItem);

                    if (_data.IsSceneNodeStateNameUnique(null, res))
                    {
                        name = res;
                    }
                    else
                    {
                        int i = 1;
                        do
                        {
                            name = String.Format("{0} {1}", res, i++);
                        } while (!_data.IsSceneNodeStateNameUnique(null, name));
                    }
                    break;

                case SceneNodeType.Entity:
                    break;
            }

            return name;
        }

        /// <summary>
        /// Top-level state wrappers keyed by ID; members of a group are reached through the group
        /// and are not stored here.
        /// </summary>
        private Dictionary<string, BCStyleClassObjectBase> m_StatesDict;

        /// <summary>
        /// The model template this node edits, set once in the constructor.
        /// </summary>
        private SceneNodeTemplate _data;

        /// <summary>
        /// Read from the editor root on every access; InitDictionary uses the same context.
        /// </summary>
        public IActionHistoryContext HistoryContext
        {
            get
            {
                return ((VDCStyleClassEditorRoot)UnderlyingData).HistoryContext;
            }
        }

        /// <summary>
        /// Removes the first model state whose name matches case-insensitively, drops its wrapper
        /// from the dictionary if present, and publishes a Remove modification carrying that
        /// wrapper. The loop ends at the first match; false means no state had the name and nothing
        /// changed.
        /// </summary>
        internal bool RemoveState(string name)
        {
            foreach (SceneNodeState state in this.Data.States)
            {
                if (String.Compare(name, state.Name, true) == 0)
                {
                    BCSceneNodeState tsnState = null;
                    if (m_StatesDict.ContainsKey(state.ID))
                    {
                        tsnState = (BCSceneNodeState)this.m_StatesDict[state.ID];
                        this.m_StatesDict.Remove(state.ID);
                    }

                    state.Remove();

                    // Notify all
                    DataAccess_ObjectModified dao = new DataAccess_ObjectModified(tsnState, ModificationType.Remove);
                    CStateServiceProvider.Instance.SetState(dao);

                    return true;
                }
            }

            return false;
        }

        /// <summary>
        /// Adds a model state using one of the owner library's graphic resources: the default
        /// resource for the template type when stateParams is null, otherwise
        /// stateParams.ResourceFileID. If the lookup throws or yields null, it returns null and the
        /// model is left unchanged. Otherwise the resource goes into mesh slot 0, any stateParams
        /// set the transform and animation, and a new wrapper is registered and announced with a
        /// New modification.
        /// </summary>
        internal BCSceneNodeState AddState(string name,
            Arena.UI.ToolWindows.Visualization.StateParams stateParams = null)
        {
            // Data.Owner must be a Library; the cast throws otherwise.
            Library _owner = (Library)Data.Owner;
            string resId = stateParams == null ? ELDENIA.Arena.UI.Services.Visualization.GraphicResourceProvider.GetApplicationResourceFileIdBySceneNodeType(Data.Type) : stateParams.ResourceFileID;

            ResourceFile _resource = null;
            try
            {
                _resource = _owner.GraphicResources[resId];
            }
            catch
            {

            }

            if (_resource != null)
            {
                SceneNodeState state = Data.States.Add(name);
                state.SetMesh(0, _resource);

                if (stateParams != null)
                {
                    state.Mesh.Scale = stateParams.Scale;
                    state.Mesh.Position = stateParams.Position.Clone();
                    state.Mesh.Rotation = stateParams.Rotation.Clone();

                    // Any animation the new mesh already has is removed first, so the state ends
                    // with no animation unless stateParams.Animation asks for one.
                    if (state.Mesh.Animation != null)
                    {
                        state.Mesh.RemoveAnimation();
                    }
                    if (stateParams.Animation)
                    {
                        state.Mesh.SetAnimationMeshAnimation();
                        state.Mesh.Animation.StartFrame = stateParams.FrameBegin;
                        state.Mesh.Animation.EndFrame = stateParams.FrameEnd;
                        state.Mesh.Animation.Speed = stateParams.Speed;
                        state.Mesh.Animation.IsLoop = stateParams.Loop;
                        state.Mesh.Animation.IsSync = stateParams.Sync;
                    }
                }

                BCSceneNodeState _state = new BCSceneNodeState(state);
                _state.SetHistoryContext(this.HistoryContext);
                m_StatesDict.Add(_state.ID, _state);

                // Notify all
                DataAccess_ObjectModified dao = new DataAccess_ObjectModified(_state, ModificationType.New);
                CStateServiceProvider.Instance.SetState(dao);

                return _state;
            }
            else
            {
                return null;
            }
        }

        /// <summary>
        /// Records adding a state as an undoable history action. Doing it adds a state with the
        /// type's default resource, selects it and refreshes the toolbox; undoing it removes the
        /// state with that name. Each step reports its success to the history as its bool result.
        /// </summary>
        public void ActionAddState(String name)
        {
            IActionHistoryContext c = HistoryContext;

            c.History.DoAction(
                (s) =>
                {
                    BCSceneNodeState state = AddState(name);
                    if (state != null)
                    {
                        state.Selected = true;
                        UpdateToolbox();

                        return true;
                    }

                    return false;

                },
                (s) =>
                {
                    if (RemoveState(name))
                    {
                        UpdateToolbox();

                        return true;
                    }

                    return false;
                });
        }

        /// <summary>
        /// The reverse of ActionAddState: doing it removes the named state, and undoing it re-adds
        /// the state through AddState with stateParams. The recreated state therefore uses the
        /// resource, transform and animation those params carry, not the type's default resource.
        /// </summary>
        public void ActionRemoveState(string name, Arena.UI.ToolWindows.Visualization.StateParams stateParams)
        {
            IActionHistoryContext c = HistoryContext;

            c.History.DoAction(
                (s) =>
                {
                    if (RemoveState(name))
                    {
                        UpdateToolbox();

                        return true;
                    }

                    return false;
                },
                (s) =>
                {
                    BCSceneNodeState state = AddState(name, stateParams);
                    if (state != null)
                    {
                        state.Selected = true;
                        UpdateToolbox();

                        return true;
                    }

                    return false;
                });
        }

        /// <summary>
        /// Only the resource toolbox lists items that depend on existing state names, so only it is
        /// refreshed after a state is added or removed.
        /// </summary>
        private void UpdateToolbox()
        {
            if (_data.Type == SceneNodeType.Resource)
            {
                ELDENIA.ADK.UI.ToolWindows.ToolboxTW.Instance.RefreshToolbox();
            }
        }
    }
}
