/*
 * Edits the series of a chart from a tab page. It lists the chart's SeriesDrawing objects and
 * shows the selected one's name, marker flags and per-component field sources, then writes edits
 * back to that drawing or its Series. InitPage must run before any handler, since it stores the
 * chart and sheet, fills the list box, selects the first entry and loads the connect and select
 * strings. Selection changes pass through SetSelectedSeriesDrawing, which caches the chosen
 * drawing in selectedSeriesDrawing, and the edit handlers write to that cached object. Leaving a
 * field-source box calls BindComponent, which removes, randomizes or binds that component and asks
 * the chart to recalculate its layout.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using SolvoTro.IxsaVex;
using SolvoTro.IxsaVex.SeriesData;
using SolvoTro.IxsaVex.Fills;

namespace SolvoTro.IxsaVex.Charting
{
	public class SeriesPage : System.Windows.Forms.TabPage, IPropertyPage
	{
		#region designer generated code

		internal IxsaVexPropertySheet propSheet;
		/// <summary>
		/// Stays null until InitPage runs; handlers such as addSeriesButton_Click and
		/// connectEdit_Leave dereference it without a check, so they rely on InitPage having been
		/// called first.
		/// </summary>
		internal Chart chart = null;
		/// <summary>
		/// Follows the list box selection: set from the selected item, or null when nothing is
		/// selected; the checkbox, fill and Leave handlers test it for null before writing.
		/// </summary>
		internal SeriesDrawing selectedSeriesDrawing = null;
		/// <summary>
		/// Raised by seriesNameEdit_Leave around its remove-and-reinsert of a list item, so the
		/// selection events from that swap do not reach SetSelectedSeriesDrawing and clear the
		/// cached drawing.
		/// </summary>
		internal bool ignoreSelectionChange = false;

		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.ListBox seriesListBox;
		private System.Windows.Forms.Button addSeriesButton;
		private System.Windows.Forms.Button removeSeriesButton;
		private System.Windows.Forms.CheckBox markerOutlineEnabled;
		private System.Windows.Forms.CheckBox linesOn;
		private System.Windows.Forms.CheckBox symbolsOn;
		private System.Windows.Forms.CheckBox sticksOn;
		private System.Windows.Forms.CheckBox labelsOn;
		private System.Windows.Forms.TextBox seriesNameEdit;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.Button markerFillButton;
		private System.Windows.Forms.GroupBox groupBox2;
		private System.Windows.Forms.Label label2;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.TextBox connectEdit;
		private System.Windows.Forms.TextBox selectEdit;
		private System.Windows.Forms.Label label10;
		private System.Windows.Forms.TextBox edtZ;
		private System.Windows.Forms.TextBox edtY;
		private System.Windows.Forms.TextBox edtX;
		private System.Windows.Forms.Label label11;
		private System.Windows.Forms.Label label12;
		private System.Windows.Forms.Label label13;
		private System.Windows.Forms.TextBox edtAngle;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.TextBox edtRadius;
		private System.Windows.Forms.TextBox edtOpen;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.TextBox edtClose;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.TextBox edtHigh;
		private System.Windows.Forms.Label label8;
		private System.Windows.Forms.TextBox edtLow;
		private System.Windows.Forms.Label label9;
		private System.Windows.Forms.GroupBox groupBox3;
		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;

		#endregion

		public SeriesPage()
		{
			// This call is required by the Windows.Forms Designer.
			InitializeComponent();

			this.Text = "Series";
		}

		/// <summary>
		/// Items are added and index 0 selected before EnableControls and SetSelectedSeriesDrawing,
		/// because both read SelectedIndex. With an empty series list the index stays -1, so the
		/// controls end up disabled and blank.
		/// </summary>
		internal void InitPage( Chart c, IxsaVexPropertySheet sheet )
		{
			chart = c;
			propSheet = sheet;
			foreach( SeriesDrawing sd in chart.SeriesDrawingList )
			{
				seriesListBox.Items.Add( sd );
			}
			if ( seriesListBox.Items.Count > 0 )
			{
				seriesListBox.SelectedIndex = 0;
			}
			connectEdit.Text = chart.OleDBConnect.ConnectString;
			selectEdit.Text = chart.OleDBConnect.SelectString;
			EnableControls();
			SetSelectedSeriesDrawing();
		}


		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null) 
				{
					components.Dispose();
				}				
			}
			base.Dispose( disposing );
		}

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent() {
			this.label1 = new System.Windows.Forms.Label();
			this.seriesListBox = new System.Windows.Forms.ListBox();
			this.addSeriesButton = new System.Windows.Forms.Button();
			this.removeSeriesButton = new System.Windows.Forms.Button();
			this.seriesNameEdit = new System.Windows.Forms.TextBox();
			this.markerOutlineEnabled = new System.Windows.Forms.CheckBox();
			this.linesOn = new System.Windows.Forms.CheckBox();
			this.symbolsOn = new System.Windows.Forms.CheckBox();
			this.sticksOn = new System.Windows.Forms.CheckBox();
			this.labelsOn = new System.Windows.Forms.CheckBox();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.markerFillButton = new System.Windows.Forms.Button();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.selectEdit = new System.Windows.Forms.TextBox();
			this.connectEdit = new System.Windows.Forms.TextBox();
			this.label3 = new System.Windows.Forms.Label();
			this.label2 = new System.Windows.Forms.Label();
			this.label10 = new System.Windows.Forms.Label();
			this.edtZ = new System.Windows.Forms.TextBox();
			this.edtY = new System.Windows.Forms.TextBox();
			this.edtX = new System.Windows.Forms.TextBox();
			this.label11 = new System.Windows.Forms.Label();
			this.label12 = new System.Windows.Forms.Label();
			this.label13 = new System.Windows.Forms.Label();
			this.edtAngle = new System.Windows.Forms.TextBox();
			this.label4 = new System.Windows.Forms.Label();
			this.label5 = new System.Windows.Forms.Label();
			this.edtRadius = new System.Windows.Forms.TextBox();
			this.edtOpen = new System.Windows.Forms.TextBox();
			this.label6 = new System.Windows.Forms.Label();
			this.edtClose = new System.Windows.Forms.TextBox();
			this.label7 = new System.Windows.Forms.Label();
			this.edtHigh = new System.Windows.Forms.TextBox();
			this.label8 = new System.Windows.Forms.Label();
			this.edtLow = new System.Windows.Forms.TextBox();
			this.label9 = new System.Windows.Forms.Label();
			this.groupBox3 = new System.Windows.Forms.GroupBox();
			this.SuspendLayout();
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(32, 32);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(40, 16);
			this.label1.TabIndex = 0;
			this.label1.Text = "&Name:";
			// 
			// seriesListBox
			// 
			this.seriesListBox.Location = new System.Drawing.Point(32, 56);
			this.seriesListBox.Name = "seriesListBox";
			this.seriesListBox.Size = new System.Drawing.Size(160, 186);
			this.seriesListBox.TabIndex = 2;
			this.seriesListBox.SelectedValueChanged += new System.EventHandler(this.seriesListBox_SelectedValueChanged);
			this.seriesListBox.Enter += new System.EventHandler(this.seriesListBox_Enter);
			// 
			// addSeriesButton
			// 
			this.addSeriesButton.Location = new System.Drawing.Point(32, 248);
			this.addSeriesButton.Name = "addSeriesButton";
			this.addSeriesButton.TabIndex = 3;
			this.addSeriesButton.Text = "&Add";
			this.addSeriesButton.Click += new System.EventHandler(this.addSeriesButton_Click);
			// 
			// removeSeriesButton
			// 
			this.removeSeriesButton.Location = new System.Drawing.Point(120, 248);
			this.removeSeriesButton.Name = "removeSeriesButton";
			this.removeSeriesButton.TabIndex = 4;
			this.removeSeriesButton.Text = "&Remove";
			this.removeSeriesButton.Click += new System.EventHandler(this.removeSeriesButton_Click);
			// 
			// seriesNameEdit
			// 
			this.seriesNameEdit.Location = new System.Drawing.Point(72, 32);
			this.seriesNameEdit.Name = "seriesNameEdit";
			this.seriesNameEdit.Size = new System.Drawing.Size(120, 20);
			this.seriesNameEdit.TabIndex = 1;
			this.seriesNameEdit.Text = "";
			this.seriesNameEdit.Leave += new System.EventHandler(this.seriesNameEdit_Leave);
			// 
			// markerOutlineEnabled
			// 
			this.markerOutlineEnabled.Location = new System.Drawing.Point(120, 316);
			this.markerOutlineEnabled.Name = "markerOutlineEnabled";
			this.markerOutlineEnabled.Size = new System.Drawing.Size(96, 24);
			this.markerOutlineEnabled.TabIndex = 26;
			this.markerOutlineEnabled.Text = "&Outline On";
			this.markerOutlineEnabled.CheckedChanged += new System.EventHandler(this.markerOutlineEnabled_CheckedChanged);
			// 
			// linesOn
			// 
			this.linesOn.Location = new System.Drawing.Point(24, 316);
			this.linesOn.Name = "linesOn";
			this.linesOn.Size = new System.Drawing.Size(96, 24);
			this.linesOn.TabIndex = 23;
			this.linesOn.Text = "&Lines On";
			this.linesOn.CheckedChanged += new System.EventHandler(this.linesOn_CheckedChanged);
			// 
			// symbolsOn
			// 
			this.symbolsOn.Location = new System.Drawing.Point(24, 344);
			this.symbolsOn.Name = "symbolsOn";
			this.symbolsOn.Size = new System.Drawing.Size(96, 24);
			this.symbolsOn.TabIndex = 24;
			this.symbolsOn.Text = "Sym&bols On";
			this.symbolsOn.CheckedChanged += new System.EventHandler(this.symbolsOn_CheckedChanged);
			// 
			// sticksOn
			// 
			this.sticksOn.Location = new System.Drawing.Point(24, 372);
			this.sticksOn.Name = "sticksOn";
			this.sticksOn.Size = new System.Drawing.Size(96, 24);
			this.sticksOn.TabIndex = 25;
			this.sticksOn.Text = "S&ticks On";
			this.sticksOn.CheckedChanged += new System.EventHandler(this.sticksOn_CheckedChanged);
			// 
			// labelsOn
			// 
			this.labelsOn.Location = new System.Drawing.Point(120, 344);
			this.labelsOn.Name = "labelsOn";
			this.labelsOn.Size = new System.Drawing.Size(96, 24);
			this.labelsOn.TabIndex = 27;
			this.labelsOn.Text = "Labels &On";
			this.labelsOn.CheckedChanged += new System.EventHandler(this.labelsOn_CheckedChanged);
			// 
			// groupBox1
			// 
			this.groupBox1.Location = new System.Drawing.Point(16, 296);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(208, 104);
			this.groupBox1.TabIndex = 46;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Marker Properties";
			// 
			// markerFillButton
			// 
			this.markerFillButton.Location = new System.Drawing.Point(120, 372);
			this.markerFillButton.Name = "markerFillButton";
			this.markerFillButton.Size = new System.Drawing.Size(76, 23);
			this.markerFillButton.TabIndex = 28;
			this.markerFillButton.Text = "&Marker Fill...";
			this.markerFillButton.Click += new System.EventHandler(this.markerFillButton_Click);
			// 
			// groupBox2
			// 
			this.groupBox2.Location = new System.Drawing.Point(232, 296);
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.Size = new System.Drawing.Size(248, 104);
			this.groupBox2.TabIndex = 47;
			this.groupBox2.TabStop = false;
			this.groupBox2.Text = "OleDb Connect Properties";
			// 
			// selectEdit
			// 
			this.selectEdit.Location = new System.Drawing.Point(244, 372);
			this.selectEdit.Name = "selectEdit";
			this.selectEdit.Size = new System.Drawing.Size(232, 20);
			this.selectEdit.TabIndex = 32;
			this.selectEdit.Text = "";
			this.selectEdit.Leave += new System.EventHandler(this.selectEdit_Leave);
			// 
			// connectEdit
			// 
			this.connectEdit.Location = new System.Drawing.Point(244, 332);
			this.connectEdit.Name = "connectEdit";
			this.connectEdit.Size = new System.Drawing.Size(232, 20);
			this.connectEdit.TabIndex = 30;
			this.connectEdit.Text = "";
			this.connectEdit.Leave += new System.EventHandler(this.connectEdit_Leave);
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(244, 356);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(72, 16);
			this.label3.TabIndex = 31;
			this.label3.Text = "Select St&ring:";
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(244, 316);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(88, 16);
			this.label2.TabIndex = 29;
			this.label2.Text = "&Connect String:";
			// 
			// label10
			// 
			this.label10.Location = new System.Drawing.Point(224, 24);
			this.label10.Name = "label10";
			this.label10.Size = new System.Drawing.Size(248, 28);
			this.label10.TabIndex = 46;
			this.label10.Text = "Enter a valid database field name below to bind a component to that field source." +
				"";
			// 
			// edtZ
			// 
			this.edtZ.Location = new System.Drawing.Point(224, 156);
			this.edtZ.Name = "edtZ";
			this.edtZ.TabIndex = 10;
			this.edtZ.Text = "";
			this.edtZ.Leave += new System.EventHandler(this.edtZ_Leave);
			// 
			// edtY
			// 
			this.edtY.Location = new System.Drawing.Point(224, 116);
			this.edtY.Name = "edtY";
			this.edtY.TabIndex = 8;
			this.edtY.Text = "";
			this.edtY.Leave += new System.EventHandler(this.edtY_Leave);
			// 
			// edtX
			// 
			this.edtX.Location = new System.Drawing.Point(224, 76);
			this.edtX.Name = "edtX";
			this.edtX.TabIndex = 6;
			this.edtX.Text = "";
			this.edtX.Leave += new System.EventHandler(this.edtX_Leave);
			// 
			// label11
			// 
			this.label11.Location = new System.Drawing.Point(224, 140);
			this.label11.Name = "label11";
			this.label11.Size = new System.Drawing.Size(16, 16);
			this.label11.TabIndex = 9;
			this.label11.Text = "&Z:";
			this.label11.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
			// 
			// label12
			// 
			this.label12.Location = new System.Drawing.Point(224, 100);
			this.label12.Name = "label12";
			this.label12.Size = new System.Drawing.Size(16, 16);
			this.label12.TabIndex = 7;
			this.label12.Text = "&Y:";
			this.label12.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
			// 
			// label13
			// 
			this.label13.Location = new System.Drawing.Point(224, 60);
			this.label13.Name = "label13";
			this.label13.Size = new System.Drawing.Size(16, 16);
			this.label13.TabIndex = 5;
			this.label13.Text = "&X:";
			this.label13.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
			// 
			// edtAngle
			// 
			this.edtAngle.Location = new System.Drawing.Point(224, 196);
			this.edtAngle.Name = "edtAngle";
			this.edtAngle.TabIndex = 12;
			this.edtAngle.Text = "";
			this.edtAngle.Leave += new System.EventHandler(this.edtAngle_Leave);
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(224, 180);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(44, 16);
			this.label4.TabIndex = 11;
			this.label4.Text = "An&gle:";
			this.label4.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(224, 220);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(44, 16);
			this.label5.TabIndex = 13;
			this.label5.Text = "Radi&us:";
			this.label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
			// 
			// edtRadius
			// 
			this.edtRadius.Location = new System.Drawing.Point(224, 236);
			this.edtRadius.Name = "edtRadius";
			this.edtRadius.TabIndex = 14;
			this.edtRadius.Text = "";
			this.edtRadius.Leave += new System.EventHandler(this.edtRadius_Leave);
			// 
			// edtOpen
			// 
			this.edtOpen.Location = new System.Drawing.Point(340, 76);
			this.edtOpen.Name = "edtOpen";
			this.edtOpen.TabIndex = 16;
			this.edtOpen.Text = "";
			this.edtOpen.Leave += new System.EventHandler(this.edtOpen_Leave);
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(340, 60);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(44, 16);
			this.label6.TabIndex = 15;
			this.label6.Text = "O&pen:";
			this.label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
			// 
			// edtClose
			// 
			this.edtClose.Location = new System.Drawing.Point(340, 116);
			this.edtClose.Name = "edtClose";
			this.edtClose.TabIndex = 18;
			this.edtClose.Text = "";
			this.edtClose.Leave += new System.EventHandler(this.edtClose_Leave);
			// 
			// label7
			// 
			this.label7.Location = new System.Drawing.Point(340, 100);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(44, 16);
			this.label7.TabIndex = 17;
			this.label7.Text = "Clos&e:";
			this.label7.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
			// 
			// edtHigh
			// 
			this.edtHigh.Location = new System.Drawing.Point(340, 156);
			this.edtHigh.Name = "edtHigh";
			this.edtHigh.TabIndex = 20;
			this.edtHigh.Text = "";
			this.edtHigh.Leave += new System.EventHandler(this.edtHigh_Leave);
			// 
			// label8
			// 
			this.label8.Location = new System.Drawing.Point(340, 140);
			this.label8.Name = "label8";
			this.label8.Size = new System.Drawing.Size(44, 16);
			this.label8.TabIndex = 19;
			this.label8.Text = "&High:";
			this.label8.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
			// 
			// edtLow
			// 
			this.edtLow.Location = new System.Drawing.Point(340, 196);
			this.edtLow.Name = "edtLow";
			this.edtLow.TabIndex = 22;
			this.edtLow.Text = "";
			this.edtLow.Leave += new System.EventHandler(this.edtLow_Leave);
			// 
			// label9
			// 
			this.label9.Location = new System.Drawing.Point(340, 180);
			this.label9.Name = "label9";
			this.label9.Size = new System.Drawing.Size(44, 16);
			this.label9.TabIndex = 21;
			this.label9.Text = "Lo&w:";
			this.label9.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
			// 
			// groupBox3
			// 
			this.groupBox3.Location = new System.Drawing.Point(16, 8);
			this.groupBox3.Name = "groupBox3";
			this.groupBox3.Size = new System.Drawing.Size(464, 272);
			this.groupBox3.TabIndex = 45;
			this.groupBox3.TabStop = false;
			this.groupBox3.Text = "Series and Component Field Sources";
			// 
			// SeriesPage
			// 
			this.Controls.Add(this.edtZ);
			this.Controls.Add(this.edtY);
			this.Controls.Add(this.edtX);
			this.Controls.Add(this.edtAngle);
			this.Controls.Add(this.edtRadius);
			this.Controls.Add(this.edtOpen);
			this.Controls.Add(this.edtLow);
			this.Controls.Add(this.edtHigh);
			this.Controls.Add(this.edtClose);
			this.Controls.Add(this.label11);
			this.Controls.Add(this.label12);
			this.Controls.Add(this.label13);
			this.Controls.Add(this.labelsOn);
			this.Controls.Add(this.linesOn);
			this.Controls.Add(this.markerOutlineEnabled);
			this.Controls.Add(this.seriesNameEdit);
			this.Controls.Add(this.removeSeriesButton);
			this.Controls.Add(this.addSeriesButton);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.sticksOn);
			this.Controls.Add(this.symbolsOn);
			this.Controls.Add(this.markerFillButton);
			this.Controls.Add(this.connectEdit);
			this.Controls.Add(this.selectEdit);
			this.Controls.Add(this.label10);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.label4);
			this.Controls.Add(this.label5);
			this.Controls.Add(this.label6);
			this.Controls.Add(this.label7);
			this.Controls.Add(this.label8);
			this.Controls.Add(this.label9);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.groupBox2);
			this.Controls.Add(this.seriesListBox);
			this.Controls.Add(this.groupBox3);
			this.Name = "SeriesPage";
			this.Size = new System.Drawing.Size(500, 430);
			this.ResumeLayout(false);

		}
		#endregion

		/// <summary>
		/// Switches one group of controls on or off, based only on whether a list item is selected:
		/// the remove button, five checkboxes, the name box and nine field-source boxes. The add
		/// button, marker fill button and both OleDb boxes are left enabled in either case.
		/// </summary>
		internal void EnableControls()
		{
			if ( seriesListBox.SelectedIndex != -1 )
			{
				removeSeriesButton.Enabled = true;
				markerOutlineEnabled.Enabled = true;
				linesOn.Enabled = true;
				symbolsOn.Enabled = true;
				sticksOn.Enabled = true;
				labelsOn.Enabled = true;
				
				seriesNameEdit.Enabled = true;
				edtZ.Enabled = true;
				edtY.Enabled = true;
				edtX.Enabled = true;
				edtAngle.Enabled = true;
				edtRadius.Enabled = true;
				edtOpen.Enabled = true;
				edtClose.Enabled = true;
				edtHigh.Enabled = true;
				edtLow.Enabled = true;
			}
			else
			{
				removeSeriesButton.Enabled = false;
				markerOutlineEnabled.Enabled = false;
				linesOn.Enabled = false;
				symbolsOn.Enabled = false;
				sticksOn.Enabled = false;
				labelsOn.Enabled = false;
				
				seriesNameEdit.Enabled = false;
				edtZ.Enabled = false;
				edtY.Enabled = false;
				edtX.Enabled = false;
				edtAngle.Enabled = false;
				edtRadius.Enabled = false;
				edtOpen.Enabled = false;
				edtClose.Enabled = false;
				edtHigh.Enabled = false;
				edtLow.Enabled = false;
			}
		}

		/// <summary>
		/// Setting Checked here fires the CheckedChanged handlers, but selectedSeriesDrawing
		/// already points at the new drawing, so each handler finds equal values and writes
		/// nothing. In the empty branch the field is null, so the handlers skip as well.
		/// </summary>
		private void SetSelectedSeriesDrawing()
		{
			if ( seriesListBox.SelectedIndex != -1 )
			{
				selectedSeriesDrawing = (SeriesDrawing)seriesListBox.Items[seriesListBox.SelectedIndex];
				seriesNameEdit.Text = selectedSeriesDrawing.SeriesName;
				if ( selectedSeriesDrawing.MarkerOutlineEnabled )
					markerOutlineEnabled.Checked = true;
				else
					markerOutlineEnabled.Checked = false;
				if ( selectedSeriesDrawing.MarkerLabelsOn )
					labelsOn.Checked = true;
				else
					labelsOn.Checked = false;
				if ( selectedSeriesDrawing.LinesOn )
					linesOn.Checked = true;
				else
					linesOn.Checked = false;
				if ( selectedSeriesDrawing.SymbolsOn )
					symbolsOn.Checked = true;
				else
					symbolsOn.Checked = false;
				if ( selectedSeriesDrawing.SticksOn )
					sticksOn.Checked = true;
				else
					sticksOn.Checked = false;

				// Each box receives the field source name of its component in the selected series,
				// or stays empty when that component has none.
				FillTextBox( edtAngle, SeriesComponent.Angle, selectedSeriesDrawing.GetSeries() );
				FillTextBox( edtRadius, SeriesComponent.Radius, selectedSeriesDrawing.GetSeries() );
				FillTextBox( edtHigh, SeriesComponent.High, selectedSeriesDrawing.GetSeries() );
				FillTextBox( edtLow, SeriesComponent.Low, selectedSeriesDrawing.GetSeries() );
				FillTextBox( edtOpen, SeriesComponent.Open, selectedSeriesDrawing.GetSeries() );
				FillTextBox( edtClose, SeriesComponent.Close, selectedSeriesDrawing.GetSeries() );
				FillTextBox( edtX, SeriesComponent.X, selectedSeriesDrawing.GetSeries() );
				FillTextBox( edtY, SeriesComponent.Y, selectedSeriesDrawing.GetSeries() );
				FillTextBox( edtZ, SeriesComponent.Z, selectedSeriesDrawing.GetSeries() );
			}
			else
			{
				selectedSeriesDrawing = null;
				seriesNameEdit.Text = "";
				markerOutlineEnabled.Checked = false;
				labelsOn.Checked = false;
				linesOn.Checked = false;
				symbolsOn.Checked = false;
				sticksOn.Checked = false;

				edtZ.Text = "";
				edtY.Text = "";
				edtX.Text = "";
				edtAngle.Text = "";
				edtRadius.Text = "";
				edtOpen.Text = "";
				edtClose.Text = "";
				edtHigh.Text = "";
				edtLow.Text = "";
			}
		}

		/// <summary>
		/// Clears the box first, so a component whose field source is null shows empty instead of
		/// the text left from a previously selected series.
		/// </summary>
		private void FillTextBox( TextBox txtBox, SeriesComponent comp, Series s )
		{
			txtBox.Text = null;
			string fldName = s.GetComponentFieldSource( comp );
			if ( fldName != null )
				txtBox.Text = fldName;
		}

		/// <summary>
		/// AddSeries returns the chart-side index, which is used to fetch the new drawing. The
		/// drawing is appended to the list box and selected, and the layout is recalculated before
		/// the controls are refreshed.
		/// </summary>
		private void addSeriesButton_Click(object sender, System.EventArgs e)
		{
			int idx = chart.AddSeries();
			SeriesDrawing sd = chart.GetSeriesDrawing( idx );
			int lbIdx = seriesListBox.Items.Add( sd );
			seriesListBox.SelectedIndex = lbIdx;

			chart.RecalcLayout();
			EnableControls();
			SetSelectedSeriesDrawing();
		}

		private void removeSeriesButton_Click(object sender, System.EventArgs e)
		{
			if ( seriesListBox.SelectedIndex != -1 )
			{
				// The selection moves to the next item, or to the new last item. Example: with
				// three items, removing index 2 leaves a count of 2, so the index drops to 1.
				// Removing the only item gives -1, and no selection is set.
				int seriesIdx = seriesListBox.SelectedIndex;
				seriesListBox.Items.RemoveAt( seriesIdx );
				if ( seriesIdx >= seriesListBox.Items.Count )
					seriesIdx--;
				if ( seriesIdx > -1 )
					seriesListBox.SelectedIndex = seriesIdx;
				// remember real seriesdrawings are owned by the graph
				// so have to remove them all and re-add them in the
				// order presented
				chart.RemoveAllSeries();
				// The chart's series list is rebuilt from the list box, so the list box order
				// becomes the chart's drawing order.
				for ( int idx = 0; idx < seriesListBox.Items.Count; idx++ )
				{
					chart.SeriesDrawingList.Add( (SeriesDrawing)seriesListBox.Items[idx] );
				}

				// The controls are refreshed after the rebuild, so if nothing is left selected
				// they are disabled and blanked.
				EnableControls();
				SetSelectedSeriesDrawing();
				chart.RecalcLayout();
			}
		}

		private void seriesNameEdit_Leave(object sender, System.EventArgs e)
		{
			if ( selectedSeriesDrawing != null &&
				seriesListBox.SelectedIndex >= 0 )
			{
                // Removing and reinserting the same object at the same index makes the list box
                // show the item again after the rename. The removal changes the selection, and
                // without the flag that would null selectedSeriesDrawing and clear every box.
                selectedSeriesDrawing.SeriesName = seriesNameEdit.Text;
				ignoreSelectionChange = true;
				int seriesIdx = seriesListBox.SelectedIndex;
				seriesListBox.Items.RemoveAt( seriesIdx );
				seriesListBox.Items.Insert( seriesIdx, selectedSeriesDrawing );
				seriesListBox.SelectedIndex = seriesIdx;
				selectedSeriesDrawing = (SeriesDrawing)seriesListBox.Items[seriesListBox.SelectedIndex];
				ignoreSelectionChange = false;
			}
		}

		private void seriesListBox_SelectedValueChanged(object sender, System.EventArgs e)
		{
			if ( !ignoreSelectionChange )
			{
				SetSelectedSeriesDrawing();
			}
		}

		/// <summary>
		/// Writes only when the box and the drawing differ, so programmatic loads in
		/// SetSelectedSeriesDrawing cause no writes.
		/// </summary>
		private void markerOutlineEnabled_CheckedChanged(object sender, System.EventArgs e)
		{
			if ( selectedSeriesDrawing != null &&
				selectedSeriesDrawing.MarkerOutlineEnabled != markerOutlineEnabled.Checked)
			{
				selectedSeriesDrawing.MarkerOutlineEnabled = markerOutlineEnabled.Checked;
			}
		}

		/// <summary>
		/// Same guard as the outline handler: skipped when no series is selected or the value
		/// already matches.
		/// </summary>
		private void linesOn_CheckedChanged(object sender, System.EventArgs e)
		{
			if ( selectedSeriesDrawing != null &&
				selectedSeriesDrawing.LinesOn != linesOn.Checked)
			{
				selectedSeriesDrawing.LinesOn = linesOn.Checked;
			}
		}

		private void symbolsOn_CheckedChanged(object sender, System.EventArgs e)
		{
			if ( selectedSeriesDrawing != null &&
				selectedSeriesDrawing.SymbolsOn != symbolsOn.Checked )
			{
				selectedSeriesDrawing.SymbolsOn = symbolsOn.Checked;
			}
		}

		private void sticksOn_CheckedChanged(object sender, System.EventArgs e)
		{
			if ( selectedSeriesDrawing != null &&
				selectedSeriesDrawing.SticksOn != sticksOn.Checked )
			{
				selectedSeriesDrawing.SticksOn = sticksOn.Checked;
			}
		}

		private void labelsOn_CheckedChanged(object sender, System.EventArgs e)
		{
			if ( selectedSeriesDrawing != null &&
				selectedSeriesDrawing.MarkerLabelsOn != labelsOn.Checked )
			{
				selectedSeriesDrawing.MarkerLabelsOn = labelsOn.Checked;
			}
		}

		/// <summary>
		/// Passes the selected drawing's MarkerFill to BackgroundDlg and shows it modally over this
		/// page; no result is read back from the dialog here.
		/// </summary>
		private void markerFillButton_Click(object sender, System.EventArgs e)
		{
			if ( selectedSeriesDrawing == null )
				return;
			BackgroundDlg bgDlg = new BackgroundDlg( selectedSeriesDrawing.MarkerFill );
			bgDlg.ShowDialog( this );
		}

		/// <summary>
		/// The connect and select strings belong to the chart rather than to a series, so they are
		/// written even when nothing is selected.
		/// </summary>
		private void connectEdit_Leave(object sender, System.EventArgs e)
		{
			chart.OleDBConnect.ConnectString = connectEdit.Text;
			chart.RecalcLayout();
		}

		private void selectEdit_Leave(object sender, System.EventArgs e)
		{
			chart.OleDBConnect.SelectString = selectEdit.Text;
			chart.RecalcLayout();
		}

		private void BindComponent( TextBox txtBox, SeriesComponent comp )
		{
			if ( selectedSeriesDrawing == null )
				return;

			Series s = selectedSeriesDrawing.GetSeries();
			// Treats a null Text and an empty Text the same way, as a request to drop the
			// component.
			if ( txtBox.Text == null || txtBox.Text.Length == 0 )
			{
				s.RemoveComponent( comp );
				chart.RecalcLayout();
			}
			else if ( string.Compare( "@randomize", txtBox.Text.ToLower() ) == 0 )
			{
				s.RandomizeComponent( comp, 5, 1, 100 );
				chart.RecalcLayout();
			}
			else if ( string.Compare( "@userdata", txtBox.Text.ToLower() ) == 0 )
			{
			}
			else
			{
				// Any exception from binding is reported as an invalid field name. The box is then
				// emptied and refocused so the user can retype, and RecalcLayout is not called on
				// that path.
				try
				{
					s.BindComponent( comp, chart.OleDBConnect.OleDBDataProvider, txtBox.Text );
					chart.RecalcLayout();
				}
				catch( Exception )
				{
					MessageBox.Show( "You did not enter a valid field source name.  The field source name must be one of the fields specified in the OleDB Select String.", "Field Source Error", MessageBoxButtons.OK, MessageBoxIcon.Exclamation );
					txtBox.Text = null;
					txtBox.Focus();
				}
			}
		}

		/// <summary>
		/// Each Leave handler maps one box to its SeriesComponent; the null check here repeats the
		/// one inside BindComponent.
		/// </summary>
		private void edtX_Leave(object sender, System.EventArgs e)
		{
			if ( selectedSeriesDrawing != null )
				BindComponent( edtX, SeriesComponent.X );
		}

		private void edtY_Leave(object sender, System.EventArgs e)
		{
			if ( selectedSeriesDrawing != null )
				BindComponent( edtY, SeriesComponent.Y );
		}

		/// <summary>
		/// Z, Angle, Radius and the Open/Close/High/Low handlers below follow the same pattern,
		/// each passing its own box and component.
		/// </summary>
		private void edtZ_Leave(object sender, System.EventArgs e)
		{
			if ( selectedSeriesDrawing != null )
				BindComponent( edtZ, SeriesComponent.Z );
		}

		private void edtAngle_Leave(object sender, System.EventArgs e)
		{
			if ( selectedSeriesDrawing != null )
				BindComponent( edtAngle, SeriesComponent.Angle );
		}

		private void edtRadius_Leave(object sender, System.EventArgs e)
		{
			if ( selectedSeriesDrawing != null )
				BindComponent( edtRadius, SeriesComponent.Radius );
		}

		private void edtOpen_Leave(object sender, System.EventArgs e)
		{
			if ( selectedSeriesDrawing != null )
				BindComponent( edtOpen, SeriesComponent.Open );
		}

		private void edtClose_Leave(object sender, System.EventArgs e)
		{
			if ( selectedSeriesDrawing != null )
				BindComponent( edtClose, SeriesComponent.Close );
		}

		private void edtHigh_Leave(object sender, System.EventArgs e)
		{
			if ( selectedSeriesDrawing != null )
				BindComponent( edtHigh, SeriesComponent.High );
		}

		private void edtLow_Leave(object sender, System.EventArgs e)
		{
			if ( selectedSeriesDrawing != null )
				BindComponent( edtLow, SeriesComponent.Low );
		}

		private void seriesListBox_Enter(object sender, System.EventArgs e)
		{
		}

		#region IPropertyPage Members

		public void UpdatePage()
		{
		}

		#endregion
	}
}
