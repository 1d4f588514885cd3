/*
 * Builds a fixed-size modal dialog in code: an editable combo box listing the scene's camera
 * names, and a drop-down list of the two camera types. After it closes, callers read the trimmed
 * typed name and SelectedView. SelectedView looks that name up again among the cameras, ignoring
 * case, to tell an existing view from a new one.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using Control = System.Windows.Forms.Control;
using Label = System.Windows.Forms.Label;
using Point = System.Drawing.Point;
using ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// Asks under which view (camera) the current view is saved: a typed name that matches no view
    /// makes a new one (SelectedViewName), a view's name chooses that view (SelectedView) to be
    /// overwritten. The camera type can be chosen when CameraTypeEnabled.
    /// </summary>
    public class SaveViewDialog : Form
    {
        /// <summary>
        /// Kept so SelectedView can search the cameras when it is read, not only when the dialog is
        /// built.
        /// </summary>
        private SceneCameras m_cameras;
        private ComboBox m_name;
        private ComboBox m_type;

        public SaveViewDialog(SceneCameras cameras)
        {
            m_cameras = cameras;
            Label nameLabel = new Label();
            nameLabel.Text = "View name:";
            nameLabel.SetBounds(12, 15, 90, 20);
            m_name = new ComboBox();
            m_name.SetBounds(106, 12, 220, 21);
            // Names are copied once. The combo box keeps its default editable style, so the user
            // can type a new name or choose an existing one.
            foreach (Camera camera in cameras)
                m_name.Items.Add(camera.Name);
            Label typeLabel = new Label();
            typeLabel.Text = "Camera type:";
            typeLabel.SetBounds(12, 45, 90, 20);
            m_type = new ComboBox();
            // The drop-down list style allows only the two added camera types, with Perspective
            // preselected.
            m_type.DropDownStyle = ComboBoxStyle.DropDownList;
            m_type.SetBounds(106, 42, 220, 21);
            m_type.Items.Add(CameraType.Perspective);
            m_type.Items.Add(CameraType.Ortho);
            m_type.SelectedItem = CameraType.Perspective;
            Button ok = new Button();
            ok.Text = "OK";
            // With DialogResult set, clicking the button closes a modally shown dialog with that
            // result.
            ok.DialogResult = DialogResult.OK;
            ok.Location = new Point(170, 76);
            Button cancel = new Button();
            cancel.Text = "Cancel";
            cancel.DialogResult = DialogResult.Cancel;
            cancel.Location = new Point(251, 76);
            Controls.AddRange(new Control[] { nameLabel, m_name, typeLabel, m_type, ok, cancel });
            // Enter presses OK and Escape presses Cancel.
            AcceptButton = ok;
            CancelButton = cancel;
            Text = "Save View";
            ClientSize = new Size(338, 110);
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = MinimizeBox = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;
        }

        public CameraType SelectedCameraType
        {
            get { return (CameraType)m_type.SelectedItem; }
            set { m_type.SelectedItem = value; }
        }

        public bool CameraTypeEnabled
        {
            get { return m_type.Enabled; }
            set { m_type.Enabled = value; }
        }

        public string SelectedViewName
        {
            // Surrounding spaces are cut, so " Top " is read as "Top"; the setter stores the text
            // untrimmed.
            get { return m_name.Text.Trim(); }
            set { m_name.Text = value; }
        }

        /// <summary>
        /// The existing view whose name was chosen or typed; null for a new name.
        /// </summary>
        public Camera SelectedView
        {
            get
            {
                foreach (Camera camera in m_cameras)
                {
                    // The match is ordinal and ignores case, so a typed "top" picks a camera named
                    // "Top". The first match in the collection wins.
                    if (string.Equals(camera.Name, SelectedViewName, StringComparison.OrdinalIgnoreCase))
                        return camera;
                }
                return null;
            }
        }
    }
}
