using System;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.Arena3D.Design;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena.Logic
{
    /// <summary>
    /// A dashboard of a visualization in the explorer (the editor of the data class opens it).
    /// </summary>
    [BusinessClass("ELDENIA.Arena3D.Design.Dashboard")]
    public class BCDashboard : BCExplorerBase
    {
        public BCDashboard(Dashboard obj)
            : this(new DataMemberInfo(obj))
        {
        }

        public BCDashboard(DataMemberInfo data)
            : base(data.Data)
        {
        }

        public new Dashboard Data
        {
            get { return (Dashboard)UnderlyingData; }
        }

        public override string IconKey
        {
            get { return "dashboard"; }
        }

        public override IMember ParentData
        {
            get { return Data.Owner as IMember; }
        }
    }
}
