using System;
using System.Drawing;
using System.Windows.Forms;
using System.ComponentModel;

namespace ELDENIA.ADK.UI.ToolWindows
{
	/// <summary>
	/// Borderless single line text box hosted in a user control.
	/// </summary>
	public class TaskTextBox : System.Windows.Forms.UserControl
	{
		public System.Windows.Forms.TextBox textBox;
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Default constructor
		/// </summary>
		public TaskTextBox()
		{
			InitializeComponent();
		}

		/// <summary>
		/// This hides the non-virtual Control.Focus. A call through a Control reference focuses the
		/// user control, not the inner box.
		/// </summary>
		public bool Focus()
		{ 
			return textBox.Focus(); 
		}

		public override bool Focused 
		{ 
			get { return textBox.Focused; } 
		}

		public override string Text
		{
			get { return textBox.Text; }
			set { textBox.Text = value; }
		}
		public string SelectedText
		{
			get { return textBox.SelectedText; }
			set { textBox.SelectedText = value; }
		}

		/// <summary>
		/// Handlers are attached to the inner text box, so they receive it as the sender.
		/// </summary>
		public event KeyEventHandler KeyDown
		{
			add {textBox.KeyDown += value;}
			remove {textBox.KeyDown -= value;}
		}

		public event EventHandler LostFocus
		{
			add {textBox.LostFocus += value;}
			remove {textBox.LostFocus -= value;}
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if ( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.textBox = new System.Windows.Forms.TextBox();
			this.SuspendLayout();
			// 
			// textBox
			// 
			this.textBox.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left) | System.Windows.Forms.AnchorStyles.Right);
			this.textBox.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.textBox.Location = new System.Drawing.Point(1, 1);
			this.textBox.Name = "textBox";
			this.textBox.Size = new System.Drawing.Size(342, 13);
			this.textBox.TabIndex = 0;
			this.textBox.Text = "";
			this.textBox.Multiline = false;
			this.textBox.WordWrap = false;
			// 
			// TaskTextBox
			// 
			this.BackColor = Color.Green;
			this.Controls.AddRange(new System.Windows.Forms.Control[] {this.textBox});
			this.Name = "TaskTextBox";
			this.Size = new System.Drawing.Size(344, 16);
			this.ResumeLayout(false);
		}
		#endregion
	}
}
