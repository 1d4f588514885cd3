/*
 * Shows a fixed-size, icon-plus-text dialog used as a message box, with one OK button or a pair of
 * choice buttons. The size constructor only changes the client area. The ReportIcon and Buttons
 * setters restyle the controls as soon as they are assigned, so callers set them after
 * construction. The two-button layouts reuse btnYes and btnNo by changing their text and
 * DialogResult, and btnOK appears only in the single-OK layout. On load the form is made topmost
 * and, when it has no visible owner, it is centred on the primary screen.
 */
#region

using System;
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;

#endregion

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// Summary description for InfoForm.
	/// </summary>
	internal class InfoForm : Form
	{
		private Panel panel1;
		private Panel panel3;
		private PictureBox pictureBox1;
		private Panel panel4;
		private Label lblDescription;
		private ImageList imgList;
		private Button btnYes;
		private Button btnNo;
		private Button btnOK;
		private Panel panel2;
		private Panel panel5;
		private Panel panel6;
		private Panel panel7;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private IContainer components;

		public InfoForm()
		{
			InitializeComponent();
		}

		/// <summary>
		/// Medium gives a 634x97 client area and Large gives 634x140; any other value keeps the
		/// designer size of 368x87.
		/// </summary>
		public InfoForm(InfoFormSize size)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

			switch (size)
			{
				case InfoFormSize.Medium:
					ClientSize = new Size(634, 97);
					break;

				case InfoFormSize.Large:
					ClientSize = new Size(634, 140);
					break;
			}
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing)
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code

		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			components = new Container();
			ComponentResourceManager resources = new ComponentResourceManager(typeof (InfoForm));
			panel1 = new Panel();
			lblDescription = new Label();
			panel3 = new Panel();
			pictureBox1 = new PictureBox();
			panel7 = new Panel();
			panel4 = new Panel();
			panel6 = new Panel();
			panel2 = new Panel();
			panel5 = new Panel();
			btnNo = new Button();
			btnOK = new Button();
			btnYes = new Button();
			imgList = new ImageList(components);
			panel1.SuspendLayout();
			panel3.SuspendLayout();
			((ISupportInitialize) (pictureBox1)).BeginInit();
			panel4.SuspendLayout();
			panel5.SuspendLayout();
			SuspendLayout();
			//
			// panel1
			//
			panel1.Controls.Add(lblDescription);
			panel1.Controls.Add(panel3);
			panel1.Controls.Add(panel7);
			panel1.Controls.Add(panel4);
			panel1.Dock = DockStyle.Fill;
			panel1.Location = new Point(0, 0);
			panel1.Name = "panel1";
			panel1.Size = new Size(368, 87);
			panel1.TabIndex = 5;
			//
			// lblDescription
			//
			lblDescription.Dock = DockStyle.Fill;
			lblDescription.Location = new Point(56, 8);
			lblDescription.Name = "lblDescription";
			lblDescription.Size = new Size(312, 31);
			lblDescription.TabIndex = 11;
			lblDescription.Text = "Description.";
			lblDescription.TextAlign = ContentAlignment.MiddleLeft;
			//
			// panel3
			//
			panel3.Controls.Add(pictureBox1);
			panel3.Dock = DockStyle.Left;
			panel3.Location = new Point(0, 8);
			panel3.Name = "panel3";
			panel3.Size = new Size(56, 31);
			panel3.TabIndex = 9;
			//
			// pictureBox1
			//
			pictureBox1.Dock = DockStyle.Fill;
			pictureBox1.Image = ((Image) (resources.GetObject("pictureBox1.Image")));
			pictureBox1.Location = new Point(0, 0);
			pictureBox1.Name = "pictureBox1";
			pictureBox1.Size = new Size(56, 31);
			pictureBox1.SizeMode = PictureBoxSizeMode.CenterImage;
			pictureBox1.TabIndex = 6;
			pictureBox1.TabStop = false;
			//
			// panel7
			//
			panel7.Dock = DockStyle.Top;
			panel7.Location = new Point(0, 0);
			panel7.Name = "panel7";
			panel7.Size = new Size(368, 8);
			panel7.TabIndex = 12;
			//
			// panel4
			//
			panel4.Controls.Add(panel6);
			panel4.Controls.Add(panel2);
			panel4.Controls.Add(panel5);
			panel4.Dock = DockStyle.Bottom;
			panel4.Location = new Point(0, 39);
			panel4.Name = "panel4";
			panel4.Size = new Size(368, 48);
			panel4.TabIndex = 10;
			//
			// panel6
			//
			panel6.Dock = DockStyle.Right;
			panel6.Location = new Point(280, 0);
			panel6.Name = "panel6";
			panel6.Size = new Size(88, 48);
			panel6.TabIndex = 16;
			//
			// panel2
			//
			panel2.Dock = DockStyle.Left;
			panel2.Location = new Point(0, 0);
			panel2.Name = "panel2";
			panel2.Size = new Size(88, 48);
			panel2.TabIndex = 14;
			//
			// panel5
			//
			panel5.Controls.Add(btnNo);
			panel5.Controls.Add(btnOK);
			panel5.Controls.Add(btnYes);
			panel5.Dock = DockStyle.Fill;
			panel5.Location = new Point(0, 0);
			panel5.Name = "panel5";
			panel5.Size = new Size(368, 48);
			panel5.TabIndex = 15;
			//
			// btnNo
			//
			btnNo.Anchor = AnchorStyles.None;
			btnNo.DialogResult = DialogResult.No;
			btnNo.Location = new Point(188, 16);
			btnNo.Name = "btnNo";
			btnNo.Size = new Size(80, 24);
			btnNo.TabIndex = 12;
			btnNo.Text = "&No";
			btnNo.Visible = false;
			btnNo.Click += new EventHandler(button_Click);
			//
			// btnOK
			//
			btnOK.Anchor = AnchorStyles.None;
			btnOK.DialogResult = DialogResult.OK;
			btnOK.Location = new Point(132, 16);
			btnOK.Name = "btnOK";
			btnOK.Size = new Size(80, 24);
			btnOK.TabIndex = 13;
			btnOK.Text = "&OK";
			//
			// btnYes
			//
			btnYes.Anchor = AnchorStyles.None;
			btnYes.DialogResult = DialogResult.Yes;
			btnYes.Location = new Point(100, 16);
			btnYes.Name = "btnYes";
			btnYes.Size = new Size(80, 24);
			btnYes.TabIndex = 11;
			btnYes.Text = "&Yes";
			btnYes.Visible = false;
			btnYes.Click += new EventHandler(button_Click);
			//
			// imgList
			//
			imgList.ImageStream = ((ImageListStreamer) (resources.GetObject("imgList.ImageStream")));
			imgList.TransparentColor = Color.Transparent;
			imgList.Images.SetKeyName(0, "");
			imgList.Images.SetKeyName(1, "");
			imgList.Images.SetKeyName(2, "");
			imgList.Images.SetKeyName(3, "");
			//
			// InfoForm
			//
			AutoScaleMode = AutoScaleMode.None;
			ClientSize = new Size(368, 87);
			Controls.Add(panel1);
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = false;
			MinimizeBox = false;
			MinimumSize = new Size(300, 112);
			Name = "InfoForm";
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.CenterParent;
			Text = "InfoForm";
			Load += new EventHandler(InfoForm_Load);
			panel1.ResumeLayout(false);
			panel3.ResumeLayout(false);
			((ISupportInitialize) (pictureBox1)).EndInit();
			panel4.ResumeLayout(false);
			panel5.ResumeLayout(false);
			ResumeLayout(false);
		}

		#endregion

		#region Constructor

		#endregion

		#region Properties

		public string Caption
		{
			get { return Text; }
			set { Text = value; }
		}

		public string Description
		{
			get { return lblDescription.Text; }
			set { lblDescription.Text = value; }
		}

		/// <summary>
		/// The default is Information, but ApplyIconStyles runs only from the setter, so the
		/// picture box keeps the image loaded from resources until ReportIcon is assigned.
		/// </summary>
		private ReportIcon m_icontype = ReportIcon.Information;

		public ReportIcon ReportIcon
		{
			get { return m_icontype; }
			set
			{
				m_icontype = value;
				ApplyIconStyles();
			}
		}

		/// <summary>
		/// The default bOK matches the designer visibility, with only btnOK shown, but AcceptButton
		/// and CancelButton stay unset until Buttons is assigned.
		/// </summary>
		private InfoFormButtons m_buttons = InfoFormButtons.bOK;

		public InfoFormButtons Buttons
		{
			get { return m_buttons; }
			set
			{
				m_buttons = value;
				ApplyButtonStyles();
			}
		}

		#endregion

		#region Events

		#endregion

		#region Methods

		protected virtual void ApplyIconStyles()
		{
			switch (m_icontype)
			{
				case ReportIcon.Error:
					pictureBox1.Image = SystemIcons.Error.ToBitmap();
					break;

				case ReportIcon.Exclamation:
					pictureBox1.Image = SystemIcons.Exclamation.ToBitmap();
					break;

				case ReportIcon.Information:
					pictureBox1.Image = SystemIcons.Information.ToBitmap();
					break;

				case ReportIcon.Question:
					pictureBox1.Image = SystemIcons.Question.ToBitmap();
					break;
			}
		}

		protected virtual void ApplyButtonStyles()
		{
			switch (m_buttons)
			{
				case InfoFormButtons.bOK:
					btnOK.Text = "&OK";
					btnOK.Visible = true;
					btnOK.DialogResult = DialogResult.OK;
					btnYes.Visible = false;
					btnNo.Visible = false;
					AcceptButton = btnOK;
					// Esc also maps to OK, so a single-button dialog returns OK however it is
					// dismissed.
					CancelButton = btnOK;
					break;

				case InfoFormButtons.bYesNo:
					btnYes.Text = "&Yes";
					btnYes.Visible = true;
					btnYes.DialogResult = DialogResult.Yes;
					btnNo.Text = "&No";
					btnNo.Visible = true;
					btnNo.DialogResult = DialogResult.No;
					btnOK.Visible = false;
					AcceptButton = btnYes;
					CancelButton = btnNo;
					break;

				// The OK/Cancel layout reuses btnYes and btnNo rather than btnOK, giving them new
				// captions and results.
				case InfoFormButtons.bOkCancel:
					btnYes.Text = "&OK";
					btnYes.Visible = true;
					btnYes.DialogResult = DialogResult.OK;
					btnNo.Text = "&Cancel";
					btnNo.Visible = true;
					btnNo.DialogResult = DialogResult.Cancel;
					btnOK.Visible = false;
					AcceptButton = btnYes;
					CancelButton = btnNo;
					break;

				// End returns Cancel and Continue returns OK. Enter triggers End and Esc triggers
				// Continue, because End is the accept button.
				case InfoFormButtons.bEndContinue:
					btnYes.Text = "&End";
					btnYes.Visible = true;
					btnYes.DialogResult = DialogResult.Cancel;
					btnNo.Text = "&Continue";
					btnNo.Visible = true;
					btnNo.DialogResult = DialogResult.OK;
					btnOK.Visible = false;
					AcceptButton = btnYes;
					CancelButton = btnNo;
					break;
			}
		}

		#endregion

		#region SMI+ FUNCTIONS

		/// <summary>
		/// Sets the TopMost to the form.
		/// Without a visible owner the form is centered on the primary screen,
		/// otherwise it is centered on its parent.
		/// </summary>
		/// <param name="sender">Not used.</param>
		/// <param name="e">Not used.</param>
		[Obsolete("This function have to be corrected in the next phase. See TODO list.")]
		private void InfoForm_Load(object sender, EventArgs e)
		{
			// This condition amounts to the owner being missing or hidden.
			if ((Owner == null) || (Owner != null && !Owner.Visible))
			{
				TopMost = true;
				StartPosition = FormStartPosition.Manual;
				Rectangle rc = Screen.PrimaryScreen.Bounds;
				// Centres on the primary screen's bounds, not its working area. For example, a
				// 1920x1080 screen and a 400x120 form give a location of (760, 480).
				Location = new Point((rc.Width - Width)/2, (rc.Height - Height)/2);
			}
			else
			{
				TopMost = true;
				StartPosition = FormStartPosition.CenterParent;
			}
		}

		/// <summary>
		/// Only btnYes and btnNo are wired here; btnOK ends a modal dialog through its DialogResult
		/// alone.
		/// </summary>
		private void button_Click(object sender, EventArgs e)
		{
			Close();
		}

		#endregion
	}
}
