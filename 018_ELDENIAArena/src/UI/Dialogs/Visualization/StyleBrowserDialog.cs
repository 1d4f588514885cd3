/*
 * Shows a fixed-size modal list of the open visualization library's style class templates, filled
 * once in the constructor. SelectedStyle hands back the template stored with the chosen row.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Control = System.Windows.Forms.Control;
using Label = System.Windows.Forms.Label;
using Point = System.Drawing.Point;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Services;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.UI.Dialogs.Visualization
{
    /// <summary>
    /// Lists the style classes of the open document's library; OK hands back the one chosen.
    /// </summary>
    public class StyleBrowserDialog : Form
    {
        private ListView m_list;

        public StyleBrowserDialog()
        {
            m_list = new ListView();
            m_list.View = View.List;
            m_list.MultiSelect = false;
            // With HideSelection off, the chosen row stays highlighted while focus is on the
            // buttons.
            m_list.HideSelection = false;
            m_list.SetBounds(8, 8, 384, 280);
            Button ok = new Button();
            ok.Text = "OK";
            ok.DialogResult = DialogResult.OK;
            ok.Location = new Point(236, 296);
            Button cancel = new Button();
            cancel.Text = "Cancel";
            cancel.DialogResult = DialogResult.Cancel;
            cancel.Location = new Point(317, 296);
            Controls.AddRange(new Control[] { m_list, ok, cancel });
            // Enter and Escape press OK and Cancel, and their DialogResult values close the modal
            // form.
            AcceptButton = ok;
            CancelButton = cancel;
            Text = "Style Classes";
            ClientSize = new Size(400, 328);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;

            // Yields null if the service is missing or the port is not a DataAccessPort.
            DataAccessPort port = CDataAccessServiceProvider.Instance == null ? null : CDataAccessServiceProvider.Instance.DocumentPort as DataAccessPort;
            BCVisualization root = port == null ? null : port.DocumentRoot as BCVisualization;
            // With no visualization open, the list stays empty and SelectedStyle returns null
            // after OK.
            if (root != null)
            {
                foreach (SceneNodeTemplate template in root.Data.Library.Templates)
                {
                    ListViewItem item = new ListViewItem(template.Name);
                    // The template object is kept in Tag, so two templates with the same name stay
                    // distinct and no lookup by name is needed.
                    item.Tag = template;
                    m_list.Items.Add(item);
                }
            }
        }

        public SceneNodeTemplate SelectedStyle
        {
            // MultiSelect is off, so at most one row is selected and index 0 is that row.
            get { return m_list.SelectedItems.Count == 0 ? null : (SceneNodeTemplate)m_list.SelectedItems[0].Tag; }
        }
    }
}
