/*
 * A modal report dialog that shows a description, an optional system icon, a collapsible read-only
 * detail text box and up to three buttons plus a Details button. Setting Buttons maps a preset
 * onto the fixed buttons through SetMeaningToButton, which assigns each button's text,
 * DialogResult and accept or cancel role. Setting ReportIcon chooses the icon that panel3_Paint
 * draws. When bNoClose is set, ProcessDialogKey swallows Escape and WndProc drops the system Close
 * command while keeping the menu's Close item grayed. Otherwise, closing from the title bar takes
 * the result of the current CancelButton.
 */
namespace ELDENIA.ADK.UI
{
    using System;
    using System.ComponentModel;
    using System.Drawing;
    using System.Runtime.InteropServices;
    using System.Windows.Forms;

    internal class ReportForm : Form
    {
        private Button btn1;
        private Button btn2;
        private Button btn3;
        private Button btnDetails;
        /// <summary>
        /// Tracks whether the detail pane is expanded; each Details click flips it and resizes the
        /// form to match.
        /// </summary>
        private bool bDetails;
        /// <summary>
        /// When true, Escape and the system Close command are blocked. ApplyButtonStyles sets it
        /// per preset, and a Cancel meaning clears it.
        /// </summary>
        private bool bNoClose;
        private CheckBox cbxDontShowAgain;
        private IContainer components;
        private Panel panel1;
        private Panel panel3;
        private Panel panel4;
        private RichTextBox oRTB;
        private Label lblDescription;
        private ImageList imgList;
        private ReportButtons m_repbtns;
        private ReportIcon m_icontype = ReportIcon.Error;
        private Icon dialogTypeIcon;
        /// <summary>
        /// System menu handle, fetched on first need in NoCloseWndProc and compared with the menu
        /// handle carried by WM_INITMENUPOPUP.
        /// </summary>
        private IntPtr hSysMenu;

        public ReportForm()
        {
            dialogTypeIcon = SystemIcons.Error;
            hSysMenu = IntPtr.Zero;
            InitializeComponent();
            // Starts collapsed with a client height of 127, about the height of the top panel, so
            // the detail text box docked below it is out of view.
            ShowDetails(false);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Layout: panel1, docked at the top, holds the icon panel on the left, the button strip at
        /// the bottom and the description filling the rest. oRTB fills the remaining space below.
        /// Every button and the checkbox start hidden until a preset or ShowDontShowAgainCheckbox
        /// reveals them.
        /// </summary>
        private void InitializeComponent()
        {
            components = new Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ELDENIA.ADK.UI.ReportForm));
            panel1 = new Panel();
            lblDescription = new Label();
            panel3 = new Panel();
            panel4 = new Panel();
            btn3 = new Button();
            btn2 = new Button();
            cbxDontShowAgain = new CheckBox();
            btnDetails = new Button();
            btn1 = new Button();
            oRTB = new RichTextBox();
            imgList = new ImageList(components);
            panel1.SuspendLayout();
            panel4.SuspendLayout();
            base.SuspendLayout();
            panel1.Controls.Add(lblDescription);
            panel1.Controls.Add(panel3);
            panel1.Controls.Add(panel4);
            panel1.Dock = DockStyle.Top;
            panel1.Location = new Point(0, 0);
            panel1.Name = "panel1";
            panel1.Size = new Size(0x170, 0x80);
            panel1.TabIndex = 5;
            lblDescription.Dock = DockStyle.Fill;
            lblDescription.Location = new Point(0x30, 0);
            lblDescription.Name = "lblDescription";
            lblDescription.Size = new Size(320, 0x60);
            lblDescription.TabIndex = 11;
            lblDescription.Text = "Error description.";
            lblDescription.TextAlign = ContentAlignment.MiddleLeft;
            panel3.Dock = DockStyle.Left;
            panel3.Location = new Point(0, 0);
            panel3.Name = "panel3";
            panel3.Size = new Size(0x30, 0x60);
            panel3.TabIndex = 9;
            panel3.Paint += new PaintEventHandler(this.panel3_Paint);
            panel4.Controls.Add(btn3);
            panel4.Controls.Add(btn2);
            panel4.Controls.Add(cbxDontShowAgain);
            panel4.Controls.Add(btnDetails);
            panel4.Controls.Add(btn1);
            panel4.Dock = DockStyle.Bottom;
            panel4.Location = new Point(0, 0x60);
            panel4.Name = "panel4";
            panel4.Size = new Size(0x170, 0x20);
            panel4.TabIndex = 10;
            btn3.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            btn3.Location = new Point(280, 2);
            btn3.Name = "btn3";
            btn3.Size = new Size(80, 0x18);
            btn3.TabIndex = 13;
            btn3.Text = "btn3";
            btn3.Visible = false;
            btn2.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            btn2.Location = new Point(0xc0, 2);
            btn2.Name = "btn2";
            btn2.Size = new Size(80, 0x18);
            btn2.TabIndex = 12;
            btn2.Text = "btn2";
            btn2.Visible = false;
            cbxDontShowAgain.Location = new Point(8, 0x20);
            cbxDontShowAgain.Name = "cbxDontShowAgain";
            cbxDontShowAgain.Size = new Size(0x158, 0x10);
            cbxDontShowAgain.TabIndex = 11;
            cbxDontShowAgain.Text = "In the future, do not show this message";
            cbxDontShowAgain.Visible = false;
            btnDetails.ImageAlign = ContentAlignment.TopLeft;
            btnDetails.Location = new Point(8, 2);
            btnDetails.Name = "btnDetails";
            btnDetails.Size = new Size(80, 0x18);
            btnDetails.TabIndex = 9;
            btnDetails.Text = "Details";
            btnDetails.Visible = false;
            btn1.Anchor = AnchorStyles.Top | AnchorStyles.Right;
            btn1.Location = new Point(0x68, 2);
            btn1.Name = "btn1";
            btn1.Size = new Size(80, 0x18);
            btn1.TabIndex = 12;
            btn1.Text = "btn1";
            btn1.Visible = false;
            oRTB.BackColor = SystemColors.Control;
            oRTB.DetectUrls = false;
            oRTB.Dock = DockStyle.Fill;
            oRTB.Location = new Point(0, 0x80);
            oRTB.Name = "oRTB";
            oRTB.ReadOnly = true;
            oRTB.ScrollBars = RichTextBoxScrollBars.ForcedBoth;
            oRTB.Size = new Size(0x170, 0xb5);
            oRTB.TabIndex = 6;
            oRTB.Text = "";
            oRTB.WordWrap = false;
            imgList.ImageStream = (ImageListStreamer) resources.GetObject("imgList.ImageStream");
            imgList.TransparentColor = Color.Transparent;
            imgList.Images.SetKeyName(0, "");
            imgList.Images.SetKeyName(1, "");
            imgList.Images.SetKeyName(2, "");
            imgList.Images.SetKeyName(3, "");
            base.AutoScaleMode = AutoScaleMode.None;
            base.ClientSize = new Size(0x170, 0x135);
            base.Controls.Add(oRTB);
            base.Controls.Add(panel1);
            base.MaximizeBox = false;
            base.MinimizeBox = false;
            base.MinimumSize = new Size(300, 0x98);
            base.Name = "ReportForm";
            base.ShowInTaskbar = false;
            base.StartPosition = FormStartPosition.CenterParent;
            this.Text = "btn1";
            base.Load += new EventHandler(this.ReportForm_Load);
            panel1.ResumeLayout(false);
            panel4.ResumeLayout(false);
            base.ResumeLayout(false);
        }

        public string Caption
        {
            get { return Text; }
            set { Text = value; }
        }

        public string Description
        {
            get
            {
                return lblDescription.Text;
            }
            set
            {
                lblDescription.Text = value;
            }
        }

        public string StackTrace
        {
            get
            {
                return oRTB.Text;
            }
            set
            {
                oRTB.Text = value;
            }
        }

        public ReportButtons Buttons
        {
            get
            {
                return m_repbtns;
            }
            set
            {
                m_repbtns = value;
                // The preset takes effect at once, so set this before showing the form.
                ApplyButtonStyles();
            }
        }

        public ReportIcon ReportIcon
        {
            get
            {
                return m_icontype;
            }
            set
            {
                m_icontype = value;
                // ApplyIconStyles only changes the stored icon, so the new icon appears on
                // panel3's next repaint.
                ApplyIconStyles();
            }
        }

        public string DontShowAgainCheckBoxText
        {
            get
            {
                return cbxDontShowAgain.Text;
            }
            set
            {
                cbxDontShowAgain.Text = value;
            }
        }

        public bool DontShowAgainCheckBoxValue
        {
            get
            {
                return cbxDontShowAgain.Checked;
            }
            set
            {
                cbxDontShowAgain.Checked = value;
            }
        }

        /// <summary>
        /// The third argument of each call is the tab order. AcceptButton and CancelButton go to
        /// the last button that claims them. For example, in rbQuitDetailsContinue, Continue sets
        /// CancelButton first and Quit then replaces it, so the cancel result is Abort.
        /// </summary>
        protected virtual void ApplyButtonStyles()
        {
            switch (m_repbtns)
            {
                case ReportButtons.rbOK:
                    SetMeaningToButton(btn3, buttonMeanings.OK, 0);
                    CancelButton = btn3;
                    bNoClose = true;
                    return;

                case ReportButtons.rbOKDetails:
                    SetMeaningToButton(btn3, buttonMeanings.OK, 0);
                    SetMeaningToButton(btnDetails, buttonMeanings.Details, 1);
                    bNoClose = true;
                    return;

                case ReportButtons.rbOKContinue:
                    SetMeaningToButton(btn2, buttonMeanings.OK, 0);
                    SetMeaningToButton(btn3, buttonMeanings.Continue, 1);
                    bNoClose = false;
                    return;

                case ReportButtons.rbOKDetailsContinue:
                    SetMeaningToButton(btn3, buttonMeanings.OK, 0);
                    SetMeaningToButton(btn2, buttonMeanings.Continue, 1);
                    SetMeaningToButton(btnDetails, buttonMeanings.Details, 2);
                    bNoClose = false;
                    return;

                case ReportButtons.rbQuitDetailsContinue:
                    SetMeaningToButton(btn2, buttonMeanings.Continue, 1);
                    SetMeaningToButton(btn3, buttonMeanings.Quit, 0);
                    SetMeaningToButton(btnDetails, buttonMeanings.Details, 2);
                    bNoClose = false;
                    return;

                case ReportButtons.rbYesNo:
                    bNoClose = true;
                    SetMeaningToButton(btn2, buttonMeanings.Yes, 0);
                    SetMeaningToButton(btn3, buttonMeanings.No, 1);
                    return;

                case ReportButtons.rbYesNoCancel:
                    // This must come before the Cancel call, because SetMeaningToButton clears
                    // bNoClose for Cancel; this lets rbYesNoCancel be closed with Escape or the
                    // close box.
                    bNoClose = true;
                    SetMeaningToButton(btn1, buttonMeanings.Yes, 0);
                    SetMeaningToButton(btn2, buttonMeanings.No, 1);
                    SetMeaningToButton(btn3, buttonMeanings.Cancel, 2);
                    return;

                case ReportButtons.rbYesNoDetails:
                    bNoClose = true;
                    SetMeaningToButton(btn2, buttonMeanings.Yes, 0);
                    SetMeaningToButton(btn3, buttonMeanings.No, 1);
                    SetMeaningToButton(btnDetails, buttonMeanings.Details, 2);
                    break;

                default:
                    return;
            }
        }

        /// <summary>
        /// A button given a DialogResult closes the modal form with that result when clicked.
        /// Details gets none, so it only toggles the pane.
        /// </summary>
        private void SetMeaningToButton(Button bt, buttonMeanings mean, int tabIndex)
        {
            switch (mean)
            {
                case buttonMeanings.OK:
                    bt.Text = "OK";
                    bt.DialogResult = DialogResult.OK;
                    bt.Name = "btnOK";
                    bt.Click += new EventHandler(this.btnOK_Click);
                    AcceptButton = bt;
                    break;

                case buttonMeanings.Cancel:
                    bt.Text = "Cancel";
                    bt.Name = "btnCancel";
                    bt.DialogResult = DialogResult.Cancel;
                    CancelButton = bt;
                    // A dialog that offers Cancel stays closable, so the closing guard is turned
                    // off here.
                    bNoClose = false;
                    break;

                case buttonMeanings.Yes:
                    bt.Text = "Yes";
                    bt.DialogResult = DialogResult.Yes;
                    bt.Name = "btnYes";
                    AcceptButton = bt;
                    break;

                case buttonMeanings.No:
                    bt.Text = "No";
                    bt.DialogResult = DialogResult.No;
                    bt.Name = "btnNo";
                    CancelButton = bt;
                    break;

                case buttonMeanings.Details:
                    bt.Text = "Details";
                    bt.Name = "btnDetails";
                    btnDetails.Click += new EventHandler(this.btnDetails_Click);
                    break;

                case buttonMeanings.Continue:
                    bt.DialogResult = DialogResult.Ignore;
                    bt.Name = "btnContinue";
                    bt.Text = "Continue";
                    CancelButton = bt;
                    break;

                case buttonMeanings.Quit:
                    bt.Text = "Quit";
                    bt.DialogResult = DialogResult.Abort;
                    bt.Name = "btnQuit";
                    CancelButton = bt;
                    break;
            }
            // Applied for every meaning, so any button passed here becomes visible.
            bt.Visible = true;
            bt.TabIndex = tabIndex;
        }

        /// <summary>
        /// None narrows the icon panel to 20 px and clears the icon, so panel3_Paint draws nothing.
        /// A value not listed keeps the previous icon.
        /// </summary>
        protected virtual void ApplyIconStyles()
        {
            switch (m_icontype)
            {
                case ReportIcon.Error:
                    dialogTypeIcon = SystemIcons.Error;
                    return;

                case ReportIcon.Information:
                    dialogTypeIcon = SystemIcons.Information;
                    return;

                case ReportIcon.Question:
                    dialogTypeIcon = SystemIcons.Question;
                    return;

                case ReportIcon.Exclamation:
                    dialogTypeIcon = SystemIcons.Exclamation;
                    return;

                case ReportIcon.None:
                    break;

                default:
                    return;
            }
            panel3.Width = 20;
            dialogTypeIcon = null;
        }

        /// <summary>
        /// Expanded mode makes the form resizable and 300 px tall so the text box shows. Collapsed
        /// mode returns to a fixed 127 px dialog.
        /// </summary>
        protected virtual void ShowDetails(bool det)
        {
            if (det)
            {
                FormBorderStyle = FormBorderStyle.Sizable;
                MaximizeBox = true;
                ClientSize = new Size(0x170, 300);
            }
            else
            {
                FormBorderStyle = FormBorderStyle.FixedDialog;
                MaximizeBox = false;
                ClientSize = new Size(0x170, 0x7f);
            }
        }

        /// <summary>
        /// The checkbox sits at y=32, just below the 32 px button row, so the strip grows by 24 px
        /// to 56 to reveal it.
        /// </summary>
        public void ShowDontShowAgainCheckbox(bool show)
        {
            if (show)
            {
                panel4.Height += 0x18;
                cbxDontShowAgain.Visible = true;
            }
            else
            {
                panel4.Height -= 0x18;
                cbxDontShowAgain.Visible = false;
            }
        }

        private void btnOK_Click(object sender, EventArgs e)
        {
            Close();
        }

        [Obsolete("This function have to be corrected in the next phase. See TODO list.")]
        private void ReportForm_Load(object sender, EventArgs e)
        {
            // With no visible owner, CenterParent has nothing to centre on, so the form is placed
            // at the middle of the primary screen by hand. For example, a 1920 px wide screen and
            // a 400 px wide form give x = 760.
            if ((Owner == null) || ((Owner != null) && !Owner.Visible))
            {
                TopMost = true;
                StartPosition = FormStartPosition.Manual;
                Rectangle bounds = Screen.PrimaryScreen.Bounds;
                Location = new Point((bounds.Width - Width) / 2, (bounds.Height - Height) / 2);
            }
            else
            {
                TopMost = true;
                StartPosition = FormStartPosition.CenterParent;
            }
        }

        private void btnDetails_Click(object sender, EventArgs e)
        {
            bDetails = !bDetails;
            ShowDetails(bDetails);
        }

        /// <summary>
        /// Returns true only for WM_SYSCOMMAND with SC_CLOSE, which WndProc then drops. On
        /// WM_NCPAINT, or WM_INITMENUPOPUP for this form's system menu, it regrays the Close item
        /// and returns false so normal handling continues.
        /// </summary>
        protected bool NoCloseWndProc(ref Message m)
        {
            switch (m.Msg)
            {
                case 0x85:
                    break;

                case 0x112:
                    return m.WParam.ToInt32() == 0xf060;

                case 0x117:
                    // Popups of other menus pass through untouched.
                    if (m.WParam != hSysMenu)
                    {
                        return false;
                    }
                    break;

                default:
                    return false;
            }
            if (hSysMenu == IntPtr.Zero)
            {
                hSysMenu = GetSystemMenu(Handle, false);
            }
            // An unmanaged block sized to MENUITEMINFO, freed right after SetMenuItemInfo has read
            // it.
            IntPtr ptr = Marshal.AllocHGlobal(Marshal.SizeOf(typeof(MENUITEMINFO)));
            // fState 3 grays and disables the Close item. The fresh block holds no old structure
            // to free.
            Marshal.StructureToPtr(new MENUITEMINFO(1) { fState = 3 }, ptr, false);
            SetMenuItemInfo(hSysMenu, 0xf060, false, ptr);
            Marshal.FreeHGlobal(ptr);
            return false;
        }

        [DllImport("user32.dll")]
        private static extern bool SetMenuItemInfo(IntPtr hMenu, uint uItem, bool fByPosition, IntPtr lpmii);
        [DllImport("user32.dll")]
        private static extern IntPtr GetSystemMenu(IntPtr hWnd, bool bRevert);
        /// <summary>
        /// Returning true marks the key as handled, so while bNoClose is set, Escape never reaches
        /// CancelButton.
        /// </summary>
        protected override bool ProcessDialogKey(Keys keyData)
        {
            return (bNoClose && (keyData == Keys.Escape)) || base.ProcessDialogKey(keyData);
        }

        protected override void WndProc(ref Message m)
        {
            if (bNoClose && NoCloseWndProc(ref m))
            {
                return;
            }
            // Closing from the title bar or the system menu ends with the cancel button's result.
            // For example, rbOKContinue yields Ignore from Continue.
            if ((m.Msg == 0x112) && (m.WParam.ToInt32() == 0xf060) && (base.CancelButton != null))
            {
                base.DialogResult = base.CancelButton.DialogResult;
            }
            base.WndProc(ref m);
        }

        /// <summary>
        /// Centres the 32x32 icon in panel3. At the initial 48x96 size, the icon lands at (8, 32).
        /// </summary>
        private void panel3_Paint(object sender, PaintEventArgs e)
        {
            if (dialogTypeIcon != null)
            {
                int x = (panel3.ClientSize.Width / 2) - 0x10;
                Rectangle targetRect = new Rectangle(x, (panel3.ClientSize.Height / 2) - 0x10, 0x20, 0x20);
                e.Graphics.DrawIconUnstretched(dialogTypeIcon, targetRect);
            }
        }

        private enum buttonMeanings
        {
            OK,
            Cancel,
            Yes,
            No,
            Details,
            Continue,
            Quit
        }
    }
}
