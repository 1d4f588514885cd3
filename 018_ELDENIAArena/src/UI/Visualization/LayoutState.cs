using System;
using System.Windows.Forms;
using ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// What a layout panel holds, copied out of the controls: a control (its type name and property
    /// bag) or a split (orientation, first half's share, the two halves). It moves a layout between
    /// the panels, the undo history and the design model, whose DistanceRatio is the whole size over the
    /// first half's (2 for halves), as SceneViewManager reads it.
    /// </summary>
    internal class LayoutState
    {
        public string ControlType;
        public string PropertyBag;
        public System.Windows.Forms.Orientation Orientation;
        public double Ratio = 0.5;
        public LayoutState Panel1;
        public LayoutState Panel2;

        public static LayoutState FromModel(ELDENIA.Arena3D.Design.Panel panel)
        {
            LayoutState state = new LayoutState();
            if (panel == null)
                return state;
            if (panel.Component is Container)
            {
                Container container = (Container)panel.Component;
                state.Orientation = container.Orientation == ELDENIA.Arena3D.Design.Orientation.Horizontal ?
                    System.Windows.Forms.Orientation.Horizontal : System.Windows.Forms.Orientation.Vertical;
                state.Ratio = 1 / container.DistanceRatio;
                state.Panel1 = FromModel(container.Panel1);
                state.Panel2 = FromModel(container.Panel2);
            }
            else if (panel.Component is ELDENIA.Arena3D.Design.Control)
            {
                ELDENIA.Arena3D.Design.Control control = (ELDENIA.Arena3D.Design.Control)panel.Component;
                state.ControlType = control.Type;
                state.PropertyBag = control.PropertyBag;
            }
            return state;
        }

        public void ToModel(ELDENIA.Arena3D.Design.Panel panel)
        {
            panel.RemoveComponent();
            if (Panel1 != null)
            {
                Container container = panel.SetComponentContainer();
                container.Orientation = Orientation == System.Windows.Forms.Orientation.Horizontal ?
                    ELDENIA.Arena3D.Design.Orientation.Horizontal : ELDENIA.Arena3D.Design.Orientation.Vertical;
                container.DistanceRatio = 1 / Ratio;
                Panel1.ToModel(container.SetPanel1Panel());
                Panel2.ToModel(container.SetPanel2Panel());
            }
            else if (ControlType != null)
            {
                ELDENIA.Arena3D.Design.Control control = panel.SetComponentControl();
                control.Type = ControlType;
                control.PropertyBag = PropertyBag;
            }
        }
    }
}
