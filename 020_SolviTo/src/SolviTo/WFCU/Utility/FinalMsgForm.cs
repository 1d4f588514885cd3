using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

using SolviTo.WFCU.Utility;

namespace SolviTo.WFCU.Utility
{
	/// <summary>
	/// This ia a form to show final messages to the user.
	/// </summary>
	public class FinalMsgForm : System.Windows.Forms.Form
	{
		#region Fields

		/// <summary>
		/// Set only through SetFileLink; null until then.
		/// </summary>
		private string sFileLink;

		#endregion

		#region Controls of the form.

		private System.Windows.Forms.LinkLabel fileLink;
		private System.Windows.Forms.Label msg;
		private System.Windows.Forms.Button OKButton;

		#endregion
		
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		#region Constructor.
		public FinalMsgForm()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}
		#endregion

		#region Clean up any resources being used.

		// Clean up any resources being used.
		protected override void Dispose( bool disposing )
		{
			// Managed components are released only on an explicit Dispose, not from the finalizer.
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}
		#endregion

		#region Initialize all the components.

		private void InitializeComponent()
		{
			System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(FinalMsgForm));
			this.fileLink = new System.Windows.Forms.LinkLabel();
			this.msg = new System.Windows.Forms.Label();
			this.OKButton = new System.Windows.Forms.Button();
			this.SuspendLayout();
			// 
			// fileLink
			// 
			this.fileLink.Location = new System.Drawing.Point(120, 72);
			this.fileLink.Name = "fileLink";
			this.fileLink.Size = new System.Drawing.Size(280, 23);
			this.fileLink.TabIndex = 0;
			this.fileLink.TabStop = true;
			this.fileLink.Text = "Click here to view the detailed results in the log file";
			this.fileLink.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.fileLink_LinkClicked);
			// 
			// msg
			// 
			this.msg.Location = new System.Drawing.Point(8, 16);
			this.msg.Name = "msg";
			this.msg.Size = new System.Drawing.Size(504, 48);
			this.msg.TabIndex = 2;
			this.msg.Text = "label1";
			// 
			// OKButton
			// 
			this.OKButton.Location = new System.Drawing.Point(223, 96);
			this.OKButton.Name = "OKButton";
			this.OKButton.TabIndex = 3;
			this.OKButton.Text = "OK";
			this.OKButton.Click += new System.EventHandler(this.OKButton_Click);
			// 
			// FinalMsgForm
			// 
			this.AutoScaleBaseSize = new System.Drawing.Size(5, 13);
			this.ClientSize = new System.Drawing.Size(520, 126);
			this.Controls.Add(this.OKButton);
			this.Controls.Add(this.msg);
			this.Controls.Add(this.fileLink);
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Name = "FinalMsgForm";
			this.Text = "Windows Firewall Configuration Utility";
			this.ResumeLayout(false);

		}
		#endregion

		#region Event handlers on the form.

		private void fileLink_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
		{
			// SetFileLink must be called before the link is clicked. The path goes to the shell,
			// so the log opens in whatever program is associated with its file type.
			System.Diagnostics.Process.Start(sFileLink);
		}

		private void OKButton_Click(object sender, System.EventArgs e)
		{
			this.Close();
		}
		#endregion

		#region Methods used to set the form contents.

		/// <summary>
		/// To set the message displayed on the form.
		/// </summary>
		public void SetMessageText(string sMessage)
		{
			this.msg.Text = sMessage;
		}

		/// <summary>
		/// To set the URI of the log file. This is diaplayed as a link and the 
		/// user is taken to the file.
		/// </summary>
		public void SetFileLink(string sFile)
		{
			// Only stored here; nothing opens until the link is clicked.
			this.sFileLink = sFile;
		}

		#endregion
	}
}
