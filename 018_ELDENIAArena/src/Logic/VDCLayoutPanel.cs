using System;
using ELDENIA.ADK.UI.VirtualDataClasses;
using ELDENIA.Arena.UI.Visualization;

namespace ELDENIA.Arena.Logic
{
    /// <summary>
    /// A panel of the view layout editor in the explorer. Its ID is the layout's ID followed by the
    /// panel's path in the layout, its name that of the control it holds.
    /// </summary>
    public class VDCLayoutPanel : VirtualDataClass
    {
        public VDCLayoutPanel(LayoutPanel panel)
            : base(panel)
        {
            m_ID = string.Format("{0}_{1}", panel.RootPanel.ID, panel.GetRootPath());
            m_IsValid = true;
        }

        public new LayoutPanel RelatedDataObject
        {
            get { return (LayoutPanel)base.RelatedDataObject; }
        }

        public override string Name
        {
            get
            {
                LayoutPanel panel = RelatedDataObject;
                if (panel.Control != null)
                    return panel.Control.Properties != null ? panel.Control.Properties.Name : panel.Control.DisplayName;
                return panel.IsContainerPanel ? "Split" : "Empty";
            }
        }
    }
}
