using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ELDENIA.Arena.UI.Visualization
{
	public partial class SceneLayoutEditor
	{
		private IContainer components;

		protected override void Dispose(bool disposing)
		{
			if (disposing && this.components != null)
			{
				this.components.Dispose();
			}
			this.EditorDispose(disposing);
			base.Dispose(disposing);
		}

		private void InitializeComponent()
		{
			this.panel1 = new ScenePanel();
			this.resizingTimer = new System.Timers.Timer();
			((ISupportInitialize)this.resizingTimer).BeginInit();
			base.SuspendLayout();
			this.panel1.AllowDrop = true;
			this.panel1.CanBeSelected = true;
			this.panel1.Dock = DockStyle.Fill;
			this.panel1.ID = null;
			this.panel1.IsControlSelected = false;
			this.panel1.Location = new Point(0, 0);
			this.panel1.Name = "panel1";
			this.panel1.Padding = new Padding(2);
			this.panel1.SelectedControl = null;
			this.panel1.Size = new Size(586, 407);
			this.panel1.TabIndex = 0;
			this.panel1.LayoutChanged += this.panel1_LayoutChanged;
			this.panel1.GetControlInstance += this.panel1_GetControlInstance;
			this.resizingTimer.AutoReset = false;
			this.resizingTimer.Interval = 200.0;
			this.resizingTimer.SynchronizingObject = this;
			this.resizingTimer.Elapsed += this.resizingTimer_Elapsed;
			base.AutoApply = true;
			base.AutoScaleDimensions = new SizeF(6f, 13f);
			base.AutoScaleMode = AutoScaleMode.Font;
			base.ClientSize = new Size(586, 407);
			base.Controls.Add(this.panel1);
			base.Name = "SceneLayoutEditor";
			this.Text = "Scene Layout Editor";
			((ISupportInitialize)this.resizingTimer).EndInit();
			base.ResumeLayout(false);
		}

		private ScenePanel panel1;
		private System.Timers.Timer resizingTimer;
	}
}
