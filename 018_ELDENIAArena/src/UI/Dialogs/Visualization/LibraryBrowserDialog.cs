/*
 * Works in one of two modes, chosen by the constructor. Made with a ResourceType, it fills a
 * fixed-size list with the open visualization library's non-application resources of that type and
 * returns the pick through SelectedItem. Made with no type, m_list stays null, and OnLoad runs a
 * file-open dialog instead and closes the form at once, keeping the chosen file in
 * SelectedLibrary.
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
    /// Lists the graphic resources of one type in the open document's library; OK hands back the one
    /// chosen (SelectedItem, whose Data is the library's ResourceFile). Made with no type, it asks
    /// for a library file instead (SelectedLibrary).
    /// </summary>
    public class LibraryBrowserDialog : Form
    {
        /// <summary>
        /// A null list marks the library-file mode, and OnLoad tests for it.
        /// </summary>
        private ListView m_list;
        private ResourceType m_type;
        /// <summary>
        /// Stays null unless the file-mode picker ends with OK.
        /// </summary>
        private string m_selectedLibrary;

        public LibraryBrowserDialog()
        {
            // Leaves m_list null, so OnLoad shows the file picker instead of the list.
            m_type = ResourceType.None;
        }

        /// <summary>
        /// The library file chosen by a dialog made with no type.
        /// </summary>
        public string SelectedLibrary
        {
            get { return m_selectedLibrary; }
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
            // When the typed constructor has built a list, the form shows normally.
            if (m_list != null)
                return;
            // No resource type: the user picks a library file.
            using (OpenFileDialog dialog = new OpenFileDialog())
            {
                dialog.Title = "Select Library";
                dialog.Filter = "All files (*.*)|*.*";
                // Mirrors the file dialog's result but maps anything other than OK to Cancel, so
                // callers only ever see OK or Cancel.
                DialogResult = dialog.ShowDialog() == DialogResult.OK ? DialogResult.OK : DialogResult.Cancel;
                if (DialogResult == DialogResult.OK)
                    m_selectedLibrary = dialog.FileName;
            }
            // Closes the form before the user sees it, because the file picker stood in for it.
            Close();
        }

        public LibraryBrowserDialog(ResourceType type)
        {
            m_type = type;
            m_list = new ListView();
            m_list.View = View.List;
            m_list.MultiSelect = false;
            m_list.HideSelection = false;
            m_list.SetBounds(8, 8, 384, 280);
            // A double-click accepts like OK, but only when an item is selected.
            m_list.DoubleClick += delegate { if (SelectedItem != null) { DialogResult = DialogResult.OK; Close(); } };
            Button ok = new Button();
            ok.Text = "OK";
            ok.DialogResult = DialogResult.OK;
            ok.Location = new Point(236, 296);
            Button cancel = new Button();
            cancel.Text = "Cancel";
            cancel.DialogResult = DialogResult.Cancel;
            cancel.Location = new Point(317, 296);
            Controls.AddRange(new Control[] { m_list, ok, cancel });
            // Enter and Escape press these buttons, and their DialogResult values close the modal
            // form.
            AcceptButton = ok;
            CancelButton = cancel;
            Text = "Library";
            ClientSize = new Size(400, 328);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
            // Runs in the constructor, so the list is filled before the form is shown.
            LoadResources();
        }

        private void LoadResources()
        {
            // Either step can yield null, when there is no data access service or the port is not
            // a DataAccessPort. In that case there is no visualization root and the list stays
            // empty.
            DataAccessPort port = CDataAccessServiceProvider.Instance == null ? null : CDataAccessServiceProvider.Instance.DocumentPort as DataAccessPort;
            BCVisualization root = port == null ? null : port.DocumentRoot as BCVisualization;
            if (root == null)
                return;
            foreach (ResourceFile res in root.Data.Library.GraphicResources)
            {
                // The type must match exactly, and application resources are left out even when
                // their type matches.
                if (res.Type == m_type && !res.IsApplicationResource)
                {
                    ListViewItem item = new ListViewItem(res.Name);
                    item.Tag = res;
                    m_list.Items.Add(item);
                }
            }
        }

        public LibraryBrowserItem SelectedItem
        {
            get
            {
                // Returns null when nothing is selected, for example when OK is pressed on an
                // empty list.
                if (m_list.SelectedItems.Count == 0)
                    return null;
                ResourceFile res = (ResourceFile)m_list.SelectedItems[0].Tag;
                // Builds a new LibraryBrowserItem on each read, with Data holding the ResourceFile
                // kept in the item's Tag.
                return new LibraryBrowserItem(res.Name, res);
            }
        }
    }
}
