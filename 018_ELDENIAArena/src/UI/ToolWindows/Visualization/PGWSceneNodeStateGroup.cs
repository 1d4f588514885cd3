using System;
using System.ComponentModel;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.Arena.Logic;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
    /// <summary>
    /// Property wrapper of a group of sub-states ("Image" of "Image¦Queue", "Image¦Seize", ...) in the style class
    /// editor's explorer: the group's name.
    /// </summary>
    [PropertyWrapperClass("ELDENIA.Arena.Logic.VDCSceneNodeStateGroup")]
    public class PGWSceneNodeStateGroup : PGWStyleClassBase
    {
        private BCSceneNodeStateGroup _bcObj;

        public PGWSceneNodeStateGroup(BCSceneNodeStateGroup bcObj, bool readOnly)
            : base(bcObj, readOnly)
        {
            _bcObj = bcObj;
        }

        public override string DisplayName { get { return _bcObj.Data.Name; } }

        [Category("Basic")]
        [ReadOnly(true)]
        public string Name
        {
            get { return _bcObj.Data.Name; }
        }
    }
}
