using System;
using System.Drawing;
using System.Windows.Forms;

namespace ELDENIA.ADK.UI
{
    /// <summary>
    /// A small borderless window with a line of text, shown over the main window while some
    /// synchronous work runs (ShowLabel). The work sets Label and Cursor as it goes.
    /// </summary>
    public class CProgress : Form
    {
        private System.Windows.Forms.Label m_label;

        private CProgress()
        {
            m_label = new System.Windows.Forms.Label();
            m_label.Dock = DockStyle.Fill;
            m_label.TextAlign = ContentAlignment.MiddleCenter;
            Controls.Add(m_label);
            FormBorderStyle = FormBorderStyle.FixedSingle;
            ControlBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            ClientSize = new Size(300, 60);
        }

        public string Label
        {
            get { return m_label.Text; }
            set
            {
                m_label.Text = value;
                m_label.Refresh();
            }
        }

        /// <summary>
        /// Shows the label, runs callback and closes the label, also when callback throws.
        /// </summary>
        public static void ShowLabel(ProgressCallback callback)
        {
            using (CProgress progress = new CProgress())
            {
                Form owner = CServiceManager.Instance == null ? null : CServiceManager.Instance.Parent as Form;
                if (owner != null && owner.Visible)
                {
                    progress.StartPosition = FormStartPosition.Manual;
                    progress.Location = new Point(owner.Left + (owner.Width - progress.Width) / 2, owner.Top + (owner.Height - progress.Height) / 2);
                    progress.Show(owner);
                    progress.Refresh();
                }
                try
                {
                    callback(progress);
                }
                finally
                {
                    progress.Close();
                }
            }
        }
    }
}
