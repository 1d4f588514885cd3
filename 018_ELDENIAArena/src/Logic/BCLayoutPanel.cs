using System;
using System.Collections.Generic;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.Arena.UI.Visualization;

namespace ELDENIA.Arena.Logic
{
    /// <summary>
    /// A panel of the view layout editor in the explorer: a split panel lists its two halves, a panel
    /// with a control shows the control's name and icon.
    /// </summary>
    public class BCLayoutPanel : BCExplorerBase
    {
        public BCLayoutPanel(VDCLayoutPanel obj)
            : this(new DataMemberInfo(obj))
        {
        }

        public BCLayoutPanel(DataMemberInfo data)
            : base(data.Data)
        {
        }

        public new VDCLayoutPanel Data
        {
            get { return (VDCLayoutPanel)UnderlyingData; }
        }

        public override string IconKey
        {
            get
            {
                LayoutPanel panel = Data.RelatedDataObject;
                if (panel.Control != null && panel.Control.IconKey != null)
                    return panel.Control.IconKey;
                return panel.IsContainerPanel ? "hwins" : "folder";
            }
        }

        public override BCExplorerBase[] GetChildren()
        {
            LayoutPanel panel = Data.RelatedDataObject;
            if (!panel.IsContainerPanel)
                return null;
            return new BCExplorerBase[] {
                new BCLayoutPanel(new VDCLayoutPanel(panel.Panel1)),
                new BCLayoutPanel(new VDCLayoutPanel(panel.Panel2)) };
        }
    }
}
