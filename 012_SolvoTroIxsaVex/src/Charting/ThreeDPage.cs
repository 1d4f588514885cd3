/*
 * A tab page that edits a chart's 3D cage: the outline color and the X, Y and Z rotations.
 * InitPage must run first, because every handler reads chart without a null check. InitPage copies
 * the chart's current values into the controls while initializingPage is set, so the ValueChanged
 * handlers don't write them straight back. After that, each axis spinner writes its rotation to
 * the chart both on change and on focus loss. The rotation increment spinner sets the step size of
 * all three axis spinners.
 */
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// ThreeDPage is a Windows Forms control designed to configure the
	/// 3D Cage object inside the Grid class.  This control appears in the Design
	/// View and is not used within the completed object.
	/// </summary>
	public class ThreeDPage : TabPage, IPropertyPage
	{		
		#region "DesignerWindow References"

		private Label label7;
		private NumericUpDown xAxisUpDown;
		private Label label1;
		private NumericUpDown yAxisUpDown;
		private Label label2;
		private NumericUpDown zAxisUpDown;
		private Label label3;
		private NumericUpDown rotateUpDown;
		private IxsaVexColorChooserCtrl cageOutlineColorChooser;
		private Label label4;

		#endregion

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// Null until InitPage assigns it, and the handlers dereference it directly.
		/// </summary>
		internal Chart			chart = null;
		internal IxsaVexPropertySheet propSheet;
		/// <summary>
		/// True only while InitPage fills the controls. Each ValueChanged handler checks it and
		/// skips pushing values to the chart during that time.
		/// </summary>
		internal bool			initializingPage = false;

		public ThreeDPage()
		{
			InitializeComponent();
			Text = "3D";
		}

		internal void InitPage(Chart c, IxsaVexPropertySheet sheet)
		{
			this.chart = c;
			this.propSheet = sheet;

			initializingPage = true;

			// initialize page settings
			//
			this.cageOutlineColorChooser.Color = chart.Grid.Cage.Outline.Color;
			// The float rotation is cast to decimal; a value outside the spinner's -1000..1000
			// range makes the NumericUpDown Value setter throw ArgumentOutOfRangeException.
			xAxisUpDown.Value = (decimal)chart.Grid.Cage.Rotation.XAxisRotation;	
			yAxisUpDown.Value = (decimal)chart.Grid.Cage.Rotation.YAxisRotation;	
			zAxisUpDown.Value = (decimal)chart.Grid.Cage.Rotation.ZAxisRotation;	

			// Cleared so that later user edits reach the chart.
			initializingPage = false;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if(components != null)
					components.Dispose();
			}
			base.Dispose( disposing );
		}

		private void InitializeComponent()
		{
			this.label7 = new Label();
			this.xAxisUpDown = new NumericUpDown();
			this.label1 = new Label();
			this.yAxisUpDown = new NumericUpDown();
			this.label2 = new Label();
			this.zAxisUpDown = new NumericUpDown();
			this.label3 = new Label();
			this.rotateUpDown = new NumericUpDown();
			this.cageOutlineColorChooser = new IxsaVexColorChooserCtrl();
			this.label4 = new Label();		
			((System.ComponentModel.ISupportInitialize)(this.xAxisUpDown)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.yAxisUpDown)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.zAxisUpDown)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.rotateUpDown)).BeginInit();
			this.SuspendLayout();

			//
			// label7
			//
			this.label7.Location = new System.Drawing.Point(104, 108);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(40, 16);
			this.label7.TabIndex = 5;
			this.label7.Text = "&X Axis:";
			//
			// xAxisUpDown
			//
			this.xAxisUpDown.Location = new System.Drawing.Point(152, 104);
			this.xAxisUpDown.Maximum = 1000;
			this.xAxisUpDown.Minimum = -1000;
			this.xAxisUpDown.Name = "xAxisUpDown";
			this.xAxisUpDown.Size = new System.Drawing.Size(52, 20);
			this.xAxisUpDown.TabIndex = 6;
			this.xAxisUpDown.ValueChanged += new System.EventHandler(this.xAxisUpDown_ValueChanged);
			this.xAxisUpDown.Leave += new System.EventHandler(this.xAxisUpDown_Leave);
			//
			// label1
			//
			this.label1.Location = new System.Drawing.Point(104, 136);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(40, 16);
			this.label1.TabIndex = 7;
			this.label1.Text = "&Y Axis:";
			//
			// yAxisUpDown
			//
			this.yAxisUpDown.Location = new System.Drawing.Point(152, 132);
			this.yAxisUpDown.Maximum = 1000;
			this.yAxisUpDown.Minimum = -1000;
			this.yAxisUpDown.Name = "yAxisUpDown";
			this.yAxisUpDown.Size = new System.Drawing.Size(52, 20);
			this.yAxisUpDown.TabIndex = 8;
			this.yAxisUpDown.ValueChanged += new System.EventHandler(this.yAxisUpDown_ValueChanged);
			this.yAxisUpDown.Leave += new System.EventHandler(this.yAxisUpDown_Leave);
			//
			// label2
			//
			this.label2.Location = new System.Drawing.Point(104, 164);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(40, 16);
			this.label2.TabIndex = 9;
			this.label2.Text = "&Z Axis:";
			//
			// zAxisUpDown
			//
			this.zAxisUpDown.Location = new System.Drawing.Point(152, 160);
			this.zAxisUpDown.Maximum = 1000;
			this.zAxisUpDown.Minimum = -1000;
			this.zAxisUpDown.Name = "zAxisUpDown";
			this.zAxisUpDown.Size = new System.Drawing.Size(52, 20);
			this.zAxisUpDown.TabIndex = 10;
			this.zAxisUpDown.ValueChanged += new System.EventHandler(this.zAxisUpDown_ValueChanged);
			this.zAxisUpDown.Leave += new System.EventHandler(this.zAxisUpDown_Leave);
			//
			// label3
			//
			this.label3.Location = new System.Drawing.Point(42, 82);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(104, 16);
			this.label3.TabIndex = 3;
			this.label3.Text = "&Rotation Increment:";
			//
			// rotateUpDown
			//
			this.rotateUpDown.Location = new System.Drawing.Point(152, 78);
			this.rotateUpDown.Maximum = 180;
			this.rotateUpDown.Minimum = 1;
			this.rotateUpDown.Name = "rotateUpDown";
			this.rotateUpDown.Size = new System.Drawing.Size(52, 20);
			this.rotateUpDown.TabIndex = 4;
			this.rotateUpDown.Value = 1;
			this.rotateUpDown.ValueChanged += new System.EventHandler(this.rotateUpDown_ValueChanged);
			this.rotateUpDown.Leave += new System.EventHandler(this.rotateUpDown_Leave);

			// cageOutlineColorChooser
			//
			this.cageOutlineColorChooser.Color = System.Drawing.Color.White;
			this.cageOutlineColorChooser.Location = new System.Drawing.Point(152, 26);
			this.cageOutlineColorChooser.Name = "cageOutlineColorChooser";
			this.cageOutlineColorChooser.Size = new System.Drawing.Size(102, 24);
			this.cageOutlineColorChooser.TabIndex = 2;
			this.cageOutlineColorChooser.ColorChangedEvent += new SolvoTro.IxsaVex.Charting.IxsaVexColorChooserCtrl.ColorChangedEventHandler(this.cageOutlineColorChooser_ColorChangedEvent);
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(20, 28);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(204, 16);
			this.label4.TabIndex = 1;
			this.label4.Text = "Cage Wall Outline Color:";
			//
			// ThreeDPage
			//
			this.Controls.AddRange(new Control[]{					
					this.cageOutlineColorChooser,
					this.label4,
					this.label3,
					this.rotateUpDown,
					this.label2,
					this.zAxisUpDown,
					this.label1,
					this.yAxisUpDown,
					this.label7,
					this.xAxisUpDown});
			this.Name = "ThreeDPage";
			this.Size = new System.Drawing.Size(500, 430);
			((System.ComponentModel.ISupportInitialize)(this.xAxisUpDown)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.yAxisUpDown)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.zAxisUpDown)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.rotateUpDown)).EndInit();
			this.ResumeLayout(false);
		}

		#region "Event Handlers"

		/// <summary>
		/// Repeats the ValueChanged work on focus loss, without the initializing check. For
		/// example, with an increment of 15, one up-arrow click on X moves 0 to 15.
		/// </summary>
		private void rotateUpDown_Leave(object sender, System.EventArgs e)
		{
			decimal increment = rotateUpDown.Value;
			xAxisUpDown.Increment = increment;
			yAxisUpDown.Increment = increment;
			zAxisUpDown.Increment = increment;
		}

		private void rotateUpDown_ValueChanged(object sender, System.EventArgs e)
		{
			if(!initializingPage)
			{
				decimal increment = rotateUpDown.Value;
				xAxisUpDown.Increment = increment;
				yAxisUpDown.Increment = increment;
				zAxisUpDown.Increment = increment;
			}
		}

		/// <summary>
		/// Writes on focus loss as well as on change, so the chart ends up holding whatever the
		/// spinner shows when the user moves on.
		/// </summary>
		private void xAxisUpDown_Leave(object sender, System.EventArgs e)
		{
			chart.Grid.Cage.Rotation.XAxisRotation = (float)xAxisUpDown.Value;
		}

		private void xAxisUpDown_ValueChanged(object sender, System.EventArgs e)
		{
			if(!initializingPage)
			{
				chart.Grid.Cage.Rotation.XAxisRotation = (float)xAxisUpDown.Value;
			}
		}

		private void yAxisUpDown_Leave(object sender, System.EventArgs e)
		{
			chart.Grid.Cage.Rotation.YAxisRotation = (float)yAxisUpDown.Value;
		}

		private void yAxisUpDown_ValueChanged(object sender, System.EventArgs e)
		{
			if(!initializingPage)
			{
				chart.Grid.Cage.Rotation.YAxisRotation = (float)yAxisUpDown.Value;
			}
		}

		private void zAxisUpDown_Leave(object sender, System.EventArgs e)
		{
			chart.Grid.Cage.Rotation.ZAxisRotation = (float)zAxisUpDown.Value;
		}

		private void zAxisUpDown_ValueChanged(object sender, System.EventArgs e)
		{
			if(!initializingPage)
			{
				chart.Grid.Cage.Rotation.ZAxisRotation = (float)zAxisUpDown.Value;
			}
		}

		/// <summary>
		/// Applies the color immediately; unlike the spinner handlers, it does not consult
		/// initializingPage.
		/// </summary>
		private void cageOutlineColorChooser_ColorChangedEvent(object sender, System.EventArgs e)
		{
			chart.Grid.Cage.Outline.Color = cageOutlineColorChooser.Color;
		}

		#endregion

		#region IPropertyPage Members

		public void UpdatePage()
		{
			// Nothing to do here, since there is no validation, and are no other pages
			// which rely on for data from this page.
		}

		#endregion

	}
}
