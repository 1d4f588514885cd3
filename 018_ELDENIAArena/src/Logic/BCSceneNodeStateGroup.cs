using System;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.Logic
{
    /// <summary>
    /// The sub-states of one state of a style class, grouped under the state's name in the style class
    /// editor's explorer.
    /// </summary>
    [ELDENIA.ADK.UI.Registration.BusinessClass("ELDENIA.Arena.Logic.VDCSceneNodeStateGroup")]
    public class BCSceneNodeStateGroup : BCStyleClassObjectBase
    {
        public BCSceneNodeStateGroup(VDCSceneNodeStateGroup obj)
            : this(new DataMemberInfo(obj))
        {
        }

        public BCSceneNodeStateGroup(DataMemberInfo data)
            : base(data)
        {
        }

        public new VDCSceneNodeStateGroup Data
        {
            get { return (VDCSceneNodeStateGroup)UnderlyingData; }
        }

        public override string IconKey
        {
            get { return "stategroup"; }
        }

        /// <summary>
        /// One BCSceneNodeState a sub-state, sharing the group's history context.
        /// </summary>
        public override BCExplorerBase[] GetChildren()
        {
            SceneNodeState[] children = Data.Children;
            BCSceneNodeState[] states = new BCSceneNodeState[children.Length];
            for (int i = 0; i < children.Length; i++)
            {
                states[i] = new BCSceneNodeState(children[i]);
                states[i].SetHistoryContext(m_historyContext);
            }
            return states;
        }
    }
}
