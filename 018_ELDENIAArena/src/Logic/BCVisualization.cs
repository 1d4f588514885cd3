using System;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;

namespace ELDENIA.Arena.Logic
{
    /// <summary>
    /// Root business class of a visualization document (the document root of the data access port).
    /// Its explorer children: the folder of its library's style classes, and those its subclasses add.
    /// </summary>
    public class BCVisualization : BCRootBase
    {
        public BCVisualization(DataMemberInfo data)
            : base(data.Data)
        {
        }

        public new ELDENIA.Arena3D.Design.Visualization Data
        {
            get { return (ELDENIA.Arena3D.Design.Visualization)UnderlyingData; }
        }

        public override string IconKey
        {
            get { return "visualization"; }
        }

        public override BCExplorerBase[] GetChildren()
        {
            return new BCExplorerBase[] { new BCStyleClassFolder(new VDCStyleClassFolder(Data.Library)) };
        }
    }
}
