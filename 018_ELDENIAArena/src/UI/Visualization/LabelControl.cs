using System;
using System.Drawing;
using System.Windows.Forms;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// A layout control that shows a centred text, e.g. the hint of an empty panel.
    /// </summary>
    public class LabelControl : LayoutControl
    {
        private Label m_label;

        public LabelControl()
        {
            m_label = new Label();
            m_label.Dock = DockStyle.Fill;
            m_label.TextAlign = ContentAlignment.MiddleCenter;
            m_label.Text = "Drop a view here";
            Controls.Add(m_label);
            DisplayName = "Empty";
        }

        public override string Text
        {
            get { return m_label.Text; }
            set { m_label.Text = value; }
        }
    }
}
