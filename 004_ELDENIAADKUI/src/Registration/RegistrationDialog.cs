/*
 * Progress and result dialog for a registration run. The caller sets ProgressMin and ProgressMax
 * while the form is hidden, shows it, and advances the bar through ProgressValue or
 * IncrementProgress. Visibility drives m_IsInProgress, which locks the range and allows
 * increments. Log calls feed the details log control, and Done then decides the outcome: any
 * logged item counts as an error. In silent mode Done closes with OK or Cancel. Otherwise it shows
 * the result text and icon and reopens the form modally, with a Details button that expands the
 * log panel.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;

using ELDENIA.ADK.UI.Logging;

namespace ELDENIA.ADK.UI.Registration
{
    public class RegistrationDialog : Form
    {
        /// <summary>
        /// Height in pixels added to the form, and given to the panel, when the details log is
        /// expanded.
        /// </summary>
        private const int DEFAULT_DETAILS_HEIGHT = 150;
        private const string DONE_LABEL = "Done!";

        private Panel panel1;
        private Label m_ResultLabel;
        private Panel panel3;
        private PictureBox m_ResultIcon;
        private Panel panel4;
        private Button m_ButtonOK;
        private Button m_ButtonDetails;
        private Button m_ButtonCancel;
        private Panel panel2;
        private Panel panel5;
        private Label m_StatusLabel;
        private ProgressBar m_ProgressBar;
        private Panel m_DetailsPanel;
        private Panel m_ResultPanel;

        /// <summary>
        /// Mirrors form visibility through VisibleChanged; it is true only while the dialog is
        /// shown.
        /// </summary>
        private bool m_IsInProgress;
        private bool m_SilentMode;
        /// <summary>
        /// Set on the first Cancel click so that Cancelled fires and Close runs at most once.
        /// </summary>
        private bool m_CancelButtonLock;
        private TextLogControl m_DetailsTextBox;
        private Label m_StatusHeader;
        private Panel m_IconPanel;
        private ResultIconEnum m_ResultIconValue;

        public enum ResultIconEnum
        {
            None,
            Error,
            Warning,
            Information
        }
        
        /// <summary>
        /// Raised from the Cancel button handler, before the form closes.
        /// </summary>
        public event EventHandler Cancelled;

        public RegistrationDialog()
        {
            InitializeComponent();
            // Must run after InitializeComponent because it reads the designer height of
            // m_DetailsPanel.
            InitializeDisplay();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            base.Dispose(disposing);
        }


        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(RegistrationDialog));
            this.panel1 = new System.Windows.Forms.Panel();
            this.panel3 = new System.Windows.Forms.Panel();
            this.m_ResultPanel = new System.Windows.Forms.Panel();
            this.m_ResultLabel = new System.Windows.Forms.Label();
            this.m_IconPanel = new System.Windows.Forms.Panel();
            this.m_ResultIcon = new System.Windows.Forms.PictureBox();
            this.m_ProgressBar = new System.Windows.Forms.ProgressBar();
            this.m_StatusLabel = new System.Windows.Forms.Label();
            this.m_StatusHeader = new System.Windows.Forms.Label();
            this.panel5 = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.panel4 = new System.Windows.Forms.Panel();
            this.m_ButtonOK = new System.Windows.Forms.Button();
            this.m_ButtonDetails = new System.Windows.Forms.Button();
            this.m_ButtonCancel = new System.Windows.Forms.Button();
            this.m_DetailsPanel = new System.Windows.Forms.Panel();
            this.m_DetailsTextBox = new ELDENIA.ADK.UI.Logging.TextLogControl();
            this.panel1.SuspendLayout();
            this.panel3.SuspendLayout();
            this.m_ResultPanel.SuspendLayout();
            this.m_IconPanel.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.m_ResultIcon)).BeginInit();
            this.panel4.SuspendLayout();
            this.m_DetailsPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // panel1
            // 
            this.panel1.Controls.Add(this.panel3);
            this.panel1.Controls.Add(this.panel4);
            this.panel1.Dock = System.Windows.Forms.DockStyle.Top;
            this.panel1.Location = new System.Drawing.Point(0, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(410, 136);
            this.panel1.TabIndex = 6;
            // 
            // panel3
            // 
            this.panel3.Controls.Add(this.m_ResultPanel);
            this.panel3.Controls.Add(this.m_ProgressBar);
            this.panel3.Controls.Add(this.m_StatusLabel);
            this.panel3.Controls.Add(this.m_StatusHeader);
            this.panel3.Controls.Add(this.panel5);
            this.panel3.Controls.Add(this.panel2);
            this.panel3.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panel3.Location = new System.Drawing.Point(0, 0);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(410, 96);
            this.panel3.TabIndex = 9;
            // 
            // m_ResultPanel
            // 
            this.m_ResultPanel.Controls.Add(this.m_ResultLabel);
            this.m_ResultPanel.Controls.Add(this.m_IconPanel);
            this.m_ResultPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_ResultPanel.Location = new System.Drawing.Point(16, 48);
            this.m_ResultPanel.Name = "m_ResultPanel";
            this.m_ResultPanel.Size = new System.Drawing.Size(378, 48);
            this.m_ResultPanel.TabIndex = 13;
            // 
            // m_ResultLabel
            // 
            this.m_ResultLabel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_ResultLabel.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.m_ResultLabel.Location = new System.Drawing.Point(40, 0);
            this.m_ResultLabel.Name = "m_ResultLabel";
            this.m_ResultLabel.Size = new System.Drawing.Size(338, 48);
            this.m_ResultLabel.TabIndex = 11;
            this.m_ResultLabel.Text = "Error description";
            this.m_ResultLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // m_IconPanel
            // 
            this.m_IconPanel.Controls.Add(this.m_ResultIcon);
            this.m_IconPanel.Dock = System.Windows.Forms.DockStyle.Left;
            this.m_IconPanel.Location = new System.Drawing.Point(0, 0);
            this.m_IconPanel.Name = "m_IconPanel";
            this.m_IconPanel.Size = new System.Drawing.Size(40, 48);
            this.m_IconPanel.TabIndex = 11;
            // 
            // m_ResultIcon
            // 
            this.m_ResultIcon.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_ResultIcon.Image = ((System.Drawing.Image)(resources.GetObject("m_ResultIcon.Image")));
            this.m_ResultIcon.Location = new System.Drawing.Point(0, 0);
            this.m_ResultIcon.Name = "m_ResultIcon";
            this.m_ResultIcon.Size = new System.Drawing.Size(40, 48);
            this.m_ResultIcon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage;
            this.m_ResultIcon.TabIndex = 6;
            this.m_ResultIcon.TabStop = false;
            // 
            // m_ProgressBar
            // 
            this.m_ProgressBar.Dock = System.Windows.Forms.DockStyle.Top;
            this.m_ProgressBar.Location = new System.Drawing.Point(16, 33);
            this.m_ProgressBar.Name = "m_ProgressBar";
            this.m_ProgressBar.Size = new System.Drawing.Size(378, 15);
            this.m_ProgressBar.TabIndex = 0;
            // 
            // m_StatusLabel
            // 
            this.m_StatusLabel.Dock = System.Windows.Forms.DockStyle.Top;
            this.m_StatusLabel.Location = new System.Drawing.Point(16, 17);
            this.m_StatusLabel.Name = "m_StatusLabel";
            this.m_StatusLabel.Size = new System.Drawing.Size(378, 16);
            this.m_StatusLabel.TabIndex = 12;
            this.m_StatusLabel.Text = "Error description.";
            this.m_StatusLabel.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            // 
            // m_StatusHeader
            // 
            this.m_StatusHeader.Dock = System.Windows.Forms.DockStyle.Top;
            this.m_StatusHeader.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.m_StatusHeader.Location = new System.Drawing.Point(16, 0);
            this.m_StatusHeader.Name = "m_StatusHeader";
            this.m_StatusHeader.Size = new System.Drawing.Size(378, 17);
            this.m_StatusHeader.TabIndex = 13;
            this.m_StatusHeader.Text = "Status";
            this.m_StatusHeader.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            // 
            // panel5
            // 
            this.panel5.Dock = System.Windows.Forms.DockStyle.Right;
            this.panel5.Location = new System.Drawing.Point(394, 0);
            this.panel5.Name = "panel5";
            this.panel5.Size = new System.Drawing.Size(16, 96);
            this.panel5.TabIndex = 11;
            // 
            // panel2
            // 
            this.panel2.Dock = System.Windows.Forms.DockStyle.Left;
            this.panel2.Location = new System.Drawing.Point(0, 0);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(16, 96);
            this.panel2.TabIndex = 10;
            // 
            // panel4
            // 
            this.panel4.Controls.Add(this.m_ButtonOK);
            this.panel4.Controls.Add(this.m_ButtonDetails);
            this.panel4.Controls.Add(this.m_ButtonCancel);
            this.panel4.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.panel4.Location = new System.Drawing.Point(0, 96);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(410, 40);
            this.panel4.TabIndex = 10;
            // 
            // m_ButtonOK
            // 
            this.m_ButtonOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.m_ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.m_ButtonOK.Enabled = false;
            this.m_ButtonOK.Location = new System.Drawing.Point(224, 8);
            this.m_ButtonOK.Name = "m_ButtonOK";
            this.m_ButtonOK.Size = new System.Drawing.Size(80, 24);
            this.m_ButtonOK.TabIndex = 10;
            this.m_ButtonOK.Text = "OK";
            this.m_ButtonOK.Click += new System.EventHandler(this.m_ButtonOK_Click);
            // 
            // m_ButtonDetails
            // 
            this.m_ButtonDetails.AccessibleRole = System.Windows.Forms.AccessibleRole.None;
            this.m_ButtonDetails.ImageAlign = System.Drawing.ContentAlignment.TopLeft;
            this.m_ButtonDetails.Location = new System.Drawing.Point(16, 8);
            this.m_ButtonDetails.Name = "m_ButtonDetails";
            this.m_ButtonDetails.Size = new System.Drawing.Size(80, 24);
            this.m_ButtonDetails.TabIndex = 9;
            this.m_ButtonDetails.Text = "Details";
            this.m_ButtonDetails.Visible = false;
            this.m_ButtonDetails.Click += new System.EventHandler(this.m_ButtonDetails_Click);
            // 
            // m_ButtonCancel
            // 
            this.m_ButtonCancel.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right)));
            this.m_ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.m_ButtonCancel.Location = new System.Drawing.Point(312, 8);
            this.m_ButtonCancel.Name = "m_ButtonCancel";
            this.m_ButtonCancel.Size = new System.Drawing.Size(80, 24);
            this.m_ButtonCancel.TabIndex = 8;
            this.m_ButtonCancel.Text = "Cancel";
            this.m_ButtonCancel.Click += new System.EventHandler(this.m_ButtonCancel_Click);
            // 
            // m_DetailsPanel
            // 
            this.m_DetailsPanel.Controls.Add(this.m_DetailsTextBox);
            this.m_DetailsPanel.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_DetailsPanel.Location = new System.Drawing.Point(0, 136);
            this.m_DetailsPanel.Name = "m_DetailsPanel";
            this.m_DetailsPanel.Size = new System.Drawing.Size(410, 279);
            this.m_DetailsPanel.TabIndex = 7;
            // 
            // m_DetailsTextBox
            // 
            this.m_DetailsTextBox.AcceptsTab = true;
            this.m_DetailsTextBox.BackColor = System.Drawing.SystemColors.Control;
            this.m_DetailsTextBox.Dock = System.Windows.Forms.DockStyle.Fill;
            this.m_DetailsTextBox.Font = new System.Drawing.Font("Courier New", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(238)));
            this.m_DetailsTextBox.HideSelection = false;
            this.m_DetailsTextBox.Location = new System.Drawing.Point(0, 0);
            this.m_DetailsTextBox.MaxLength = 0;
            this.m_DetailsTextBox.Name = "m_DetailsTextBox";
            this.m_DetailsTextBox.ReadOnly = true;
            this.m_DetailsTextBox.Size = new System.Drawing.Size(410, 279);
            this.m_DetailsTextBox.TabIndex = 0;
            this.m_DetailsTextBox.Text = "";
            this.m_DetailsTextBox.WordWrap = false;
            // 
            // RegistrationDialog
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.ClientSize = new System.Drawing.Size(410, 415);
            this.ControlBox = false;
            this.Controls.Add(this.m_DetailsPanel);
            this.Controls.Add(this.panel1);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.MinimumSize = new System.Drawing.Size(400, 160);
            this.Name = "RegistrationDialog";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "RegistrationDialog";
            this.VisibleChanged += new System.EventHandler(this.RegistrationDialog_VisibleChanged);
            this.panel1.ResumeLayout(false);
            this.panel3.ResumeLayout(false);
            this.m_ResultPanel.ResumeLayout(false);
            this.m_IconPanel.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.m_ResultIcon)).EndInit();
            this.panel4.ResumeLayout(false);
            this.m_DetailsPanel.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        
        public void InitializeDisplay()
        {
            FormBorderStyle = FormBorderStyle.FixedDialog;
            // The result starts as Cancel; it becomes OK only through Done in silent mode or
            // through the OK button's own DialogResult.
            DialogResult = DialogResult.Cancel;
            ResultIcon = ResultIconEnum.None;
            StatusLabel = null;
            ResultLabel = null;
            // Collapses the log: with the designer client height of 415 and a panel of 279, the
            // client area shrinks to 136, which is the height of the top panel alone.
            this.Height -= m_DetailsPanel.Height;
            m_DetailsPanel.Height = 0;
        }

        public int ProgressMin
        {
            get
            {
                return m_ProgressBar.Minimum;
            }
            set
            {
                // The range can change only while the dialog is hidden.
                if (m_IsInProgress)
                    throw new Exception("Cannot update ProgressMin property in the middle of some progress operation execution.");
                m_ProgressBar.Minimum = value;
            }
        }

        public int ProgressMax
        {
            get
            {
                return m_ProgressBar.Maximum;
            }
            set
            {
                if (m_IsInProgress)
                    throw new Exception("Cannot update ProgressMax property in the middle of some progress operation execution.");
                m_ProgressBar.Maximum = value;
            }
        }

        public int ProgressValue
        {
            get
            {
                return m_ProgressBar.Value;
            }
            set
            {
                // In silent mode assignments are dropped, so the getter keeps returning the old
                // bar value.
                if (!m_SilentMode)
                {
                    m_ProgressBar.Value = value;
                    // Pumps pending messages on the calling thread so that the bar repaints and
                    // clicks such as Cancel are handled during the caller's loop.
                    Application.DoEvents(); 
                }
            }
        }

        public void IncrementProgress(int incrementValue)
        {
            // Visible: advance the bar. Hidden and not silent: throw. Hidden and silent: ignore
            // the call. DoEvents runs in both of the cases that do not throw.
            if (m_IsInProgress)
                m_ProgressBar.Increment(incrementValue);
            else if (!m_SilentMode)
                throw new Exception("IncrementProgress method can be only called after some progress operation execution was started.");
            Application.DoEvents();
        }

        public string StatusLabel
        {
            get
            {
                return m_StatusLabel.Text;
            }
            set
            {
                m_StatusLabel.Text = value;
                // Repaints the label at once. This is the label's own Refresh, so it runs even in
                // silent mode.
                m_StatusLabel.Refresh();
            }
        }

        public string ResultLabel
        {
            get
            {
                return m_ResultLabel.Text;
            }
            set
            {
                m_ResultLabel.Text = value;
            }
        }

        public ResultIconEnum ResultIcon
        {
            get
            {
                return m_ResultIconValue;
            }
            set
            {
                // Each known value swaps in the matching system icon as a bitmap; any other value,
                // including None, clears the image and stores None.
                switch (value)
                {
                    case ResultIconEnum.Error:
                        {
                            System.Drawing.Icon errorIcon = System.Drawing.SystemIcons.Error;
                            m_ResultIcon.Image = (System.Drawing.Image)errorIcon.ToBitmap();
                            m_ResultIconValue = value;
                            break;
                        }
                    case ResultIconEnum.Warning:
                        {
                            System.Drawing.Icon warningIcon = System.Drawing.SystemIcons.Warning;
                            m_ResultIcon.Image = (System.Drawing.Image)warningIcon.ToBitmap();
                            m_ResultIconValue = value;
                            break;
                        }
                    case ResultIconEnum.Information:
                        {
                            System.Drawing.Icon infoIcon = System.Drawing.SystemIcons.Information;
                            m_ResultIcon.Image = (System.Drawing.Image)infoIcon.ToBitmap();
                            m_ResultIconValue = value;
                            break;
                        }
                    default:
                        m_ResultIcon.Image = null;
                        m_ResultIconValue = ResultIconEnum.None;
                        break;
                }
            }
        }

        public bool ContainsErrors
        {
            get
            {
                // Counts every item in the log, whatever its kind, so anything passed to LogItem
                // makes Done report errors.
                return m_DetailsTextBox.LogManager.Items.Count > 0;
            }
        }

        public bool SilentMode
        {
            get
            {
                return m_SilentMode;
            }
            set
            {
                m_SilentMode = value;
            }
        }

        public override void Refresh()
        {
            // In silent mode the form is not repainted.
            if (!SilentMode)
                base.Refresh();
        }
        
        public void Done()
        {
            m_IsInProgress = false;
            StatusLabel = DONE_LABEL;
            // Silent run: the result comes only from the log contents, and the form closes without
            // ever being shown for review.
            if (SilentMode)
            {
                if (ContainsErrors)
                    DialogResult = DialogResult.Cancel;
                else
                    DialogResult = DialogResult.OK;
                Close();
            }
            else
            {
                m_ButtonCancel.Enabled = false;
                m_ButtonOK.Enabled = true;
                m_ButtonOK.Focus();
                if (ContainsErrors)
                {
                    m_ButtonDetails.Visible = true;
                    ResultLabel = "Errors occured during components registration";
                    ResultIcon = ResultIconEnum.Warning;
                    // Moves the caret to the start so that the log opens at its first entry when
                    // expanded.
                    m_DetailsTextBox.Select(0, 0);
                    m_DetailsTextBox.ScrollToCaret();
                }
                else
                {
                    ResultLabel = "Components registration was successfuly performed";
                    ResultIcon = ResultIconEnum.Information;
                }
                Refresh();
                // ShowDialog cannot be called on a form that is already visible, so the form is
                // hidden first. Manual start position keeps it where it is instead of recentring
                // it. The call blocks until OK closes the dialog.
                Visible = false;
                StartPosition = FormStartPosition.Manual;
                ShowDialog();
            }
        }

        public void LogErrorMessage(string package, string assembly, string description, string details)
        {
            // Both overloads wrap their arguments in a RegistrationLogItem; this one takes a
            // details string, the next one takes an exception.
            LogItem(new RegistrationLogItem(package, assembly, description, details));
        }

        public void LogError(string package, string assembly, string description, Exception error)
        {
            LogItem(new RegistrationLogItem(package, assembly, description, error));
        }

        public void LogItem(RegistrationLogItem item)
        {
            m_DetailsTextBox.LogManager.AddItem(item);
        }

        private void OnCancelled()
        {
            if (Cancelled != null)
                Cancelled(this, EventArgs.Empty);
        }

        private void RegistrationDialog_VisibleChanged(object sender, EventArgs e)
        {
            if (Visible)
                m_IsInProgress = true;
            else
                m_IsInProgress = false;
        }

        private void m_ButtonDetails_Click(object sender, EventArgs e)
        {
            // A zero panel height means collapsed. Expanding grows the form by 150 and makes it
            // resizable. Collapsing subtracts the panel's current height, which may differ from
            // 150 if the user resized the form, because the panel fills the remaining space.
            if (m_DetailsPanel.Height == 0)
            {
                FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable;
                Height += DEFAULT_DETAILS_HEIGHT;
                m_DetailsPanel.Height = DEFAULT_DETAILS_HEIGHT;
            }
            else
            {
                FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
                Height -= m_DetailsPanel.Height;
                m_DetailsPanel.Height = 0;
            }
        }

        private void m_ButtonOK_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void m_ButtonCancel_Click(object sender, EventArgs e)
        {
            // Ignores repeated clicks once a cancel is under way.
            if (!m_CancelButtonLock)
            {
                m_CancelButtonLock = true;
                OnCancelled();
                Close();
            }
        }
    }
}
