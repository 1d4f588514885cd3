/*
 * Binds a chart legend's layout and appearance to a tab page of editors. InitPage stores the chart
 * and sheet, loads every editor from chart.Legend and fills the two drop-down lists; it must run
 * before any handler, because the handlers read chart. Each numeric editor then writes back twice:
 * on ValueChanged unless initializingPage is set, and on Leave without that check. Check boxes and
 * drop-downs write back only on change, and the two buttons open dialogs on the legend's
 * Background and TextFormat objects. UpdatePage reloads only location and size from the legend.
 */
namespace SolvoTro.IxsaVex.Charting {
	using System;
	using System.Drawing;
	using System.ComponentModel;
	using System.Windows.Forms;
	
	public class LegendPage : TabPage, IPropertyPage {
		private Button backgroundButton;
		private NumericUpDown heightEdit;
		private Label label5;
		private NumericUpDown widthEdit;
		private Label label4;
		private NumericUpDown yLocationEdit;
		private Label label3;
		private NumericUpDown xLocationEdit;
		private Label label2;
		private CheckBox autoTextColor;
		private CheckBox displayHorizontal;
		private NumericUpDown numColumns;
		private Label label1;
		private NumericUpDown boxHeight;
		private Label label6;
		private NumericUpDown boxWidth;
		private Label label7;
		private NumericUpDown marginLeft;
		private Label label8;
		private NumericUpDown marginRight;
		private Label label9;
		private NumericUpDown marginTop;
		private Label label10;
		private NumericUpDown marginBottom;
		private Label label11;
		private System.Windows.Forms.Button textFormat;
		private System.Windows.Forms.ComboBox boxMode;
		private System.Windows.Forms.Label label12;
		private System.Windows.Forms.Label label13;
		private System.Windows.Forms.ComboBox boxAlignment;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.GroupBox groupBox2;
		internal IxsaVexPropertySheet propSheet;

		/// <summary>
		///  Required designer variable.
		/// </summary>
    private System.ComponentModel.Container components = null;
    /// <summary>
    /// Source and target of every handler; it is null until InitPage runs, so the handlers rely on
    /// InitPage having been called first.
    /// </summary>
    internal Chart chart = null;
    /// <summary>
    /// True while InitPage or UpdatePage push legend values into the controls, so the ValueChanged,
    /// CheckedChanged and SelectedIndexChanged handlers do not write those same values back. The
    /// Leave handlers ignore it.
    /// </summary>
    internal bool initializingPage = false;

		public LegendPage() {
			InitializeComponent();
			// Tab caption; the designer code does not set Text.
			Text = "Legend";
		}

		internal void InitPage(Chart c, IxsaVexPropertySheet sheet) {
			chart = c;
			propSheet = sheet;
			// Raised before any Value is assigned, because each assignment that changes a value
			// raises ValueChanged at once, inside this method.
			initializingPage = true;
			// NumericUpDown throws ArgumentOutOfRangeException for a value outside its range:
			// -10000 to 10000 for location, 0 to 10000 for size, box size and margins, and 1 to
			// the default Maximum of 100 for columns.
			xLocationEdit.Value = chart.Legend.Location.X;
			yLocationEdit.Value = chart.Legend.Location.Y;
			widthEdit.Value = chart.Legend.Size.Width;
			heightEdit.Value = chart.Legend.Size.Height;
			boxWidth.Value = chart.Legend.BoxSize.Width;
			boxHeight.Value = chart.Legend.BoxSize.Height;
			marginLeft.Value = chart.Legend.MarginLeft;
			marginTop.Value = chart.Legend.MarginTop;
			marginRight.Value = chart.Legend.MarginRight;
			marginBottom.Value = chart.Legend.MarginBottom;
			numColumns.Value = chart.Legend.NumberOfColumns;
			// Both branches copy the flag, the same as Checked = AutoTextColor.
			if (chart.Legend.AutoTextColor) {
				autoTextColor.Checked = true;
			} else {
				autoTextColor.Checked = false;
			}
			if (chart.Legend.DisplayHorizontal) {
				displayHorizontal.Checked = true;
			}
			else {
				displayHorizontal.Checked = false;
			}
			// Items hold the enum values themselves, so boxMode_SelectedIndexChanged casts the
			// selected item straight back. The indexes in the switch below must match this Add
			// order, and a BoxMode outside these three cases leaves no selection.
			boxMode.Items.Add(LegendBoxMode.BoxesOn);
			boxMode.Items.Add(LegendBoxMode.IconsOn);
			boxMode.Items.Add(LegendBoxMode.Off);
			switch (chart.Legend.BoxMode) {
				case LegendBoxMode.BoxesOn:
					boxMode.SelectedIndex = 0;
					break;
				
				case LegendBoxMode.IconsOn:
					boxMode.SelectedIndex = 1;
					break;
				
				case LegendBoxMode.Off:
					boxMode.SelectedIndex = 2;
					break;
			}
			// Same scheme with eight alignments: LeftCenter is the fourth item added, so it maps
			// to index 3.
			boxAlignment.Items.Add(LegendBoxAlignment.CenterBottom);
			boxAlignment.Items.Add(LegendBoxAlignment.CenterTop);
			boxAlignment.Items.Add(LegendBoxAlignment.LeftBottom);
			boxAlignment.Items.Add(LegendBoxAlignment.LeftCenter);
			boxAlignment.Items.Add(LegendBoxAlignment.LeftTop);
			boxAlignment.Items.Add(LegendBoxAlignment.RightBottom);
			boxAlignment.Items.Add(LegendBoxAlignment.RightCenter);
			boxAlignment.Items.Add(LegendBoxAlignment.RightTop);
			switch (chart.Legend.BoxAlignment) {
				case LegendBoxAlignment.CenterBottom:
					boxAlignment.SelectedIndex = 0;
					break;
				
				case LegendBoxAlignment.CenterTop:
					boxAlignment.SelectedIndex = 1;
					break;
				
				case LegendBoxAlignment.LeftBottom:
					boxAlignment.SelectedIndex = 2;
					break;
				
				case LegendBoxAlignment.LeftCenter:
					boxAlignment.SelectedIndex = 3;
					break;
				
				case LegendBoxAlignment.LeftTop:
					boxAlignment.SelectedIndex = 4;
					break;
				
				case LegendBoxAlignment.RightBottom:
					boxAlignment.SelectedIndex = 5;
					break;
				
				case LegendBoxAlignment.RightCenter:
					boxAlignment.SelectedIndex = 6;
					break;
				
				case LegendBoxAlignment.RightTop:
					boxAlignment.SelectedIndex = 7;
					break;
			}
			// Lowered only after every control holds the legend's value, so later user edits reach
			// the legend.
			initializingPage = false;
		}
		
		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing ) {
			// InitializeComponent never creates a container, so components stays null and only the
			// base disposal runs.
			if(disposing && components != null) {
				components.Dispose();
			}
			base.Dispose( disposing );
		}
		
		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		void InitializeComponent() {
			this.backgroundButton = new System.Windows.Forms.Button();
			this.heightEdit = new System.Windows.Forms.NumericUpDown();
			this.label5 = new System.Windows.Forms.Label();
			this.widthEdit = new System.Windows.Forms.NumericUpDown();
			this.label4 = new System.Windows.Forms.Label();
			this.yLocationEdit = new System.Windows.Forms.NumericUpDown();
			this.label3 = new System.Windows.Forms.Label();
			this.xLocationEdit = new System.Windows.Forms.NumericUpDown();
			this.label2 = new System.Windows.Forms.Label();
			this.autoTextColor = new System.Windows.Forms.CheckBox();
			this.displayHorizontal = new System.Windows.Forms.CheckBox();
			this.numColumns = new System.Windows.Forms.NumericUpDown();
			this.label1 = new System.Windows.Forms.Label();
			this.boxHeight = new System.Windows.Forms.NumericUpDown();
			this.label6 = new System.Windows.Forms.Label();
			this.boxWidth = new System.Windows.Forms.NumericUpDown();
			this.label7 = new System.Windows.Forms.Label();
			this.marginLeft = new System.Windows.Forms.NumericUpDown();
			this.label8 = new System.Windows.Forms.Label();
			this.marginRight = new System.Windows.Forms.NumericUpDown();
			this.label9 = new System.Windows.Forms.Label();
			this.marginTop = new System.Windows.Forms.NumericUpDown();
			this.label10 = new System.Windows.Forms.Label();
			this.marginBottom = new System.Windows.Forms.NumericUpDown();
			this.label11 = new System.Windows.Forms.Label();
			this.textFormat = new System.Windows.Forms.Button();
			this.boxMode = new System.Windows.Forms.ComboBox();
			this.label12 = new System.Windows.Forms.Label();
			this.label13 = new System.Windows.Forms.Label();
			this.boxAlignment = new System.Windows.Forms.ComboBox();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			((System.ComponentModel.ISupportInitialize)(this.heightEdit)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.widthEdit)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.yLocationEdit)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.xLocationEdit)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.numColumns)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.boxHeight)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.boxWidth)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.marginLeft)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.marginRight)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.marginTop)).BeginInit();
			((System.ComponentModel.ISupportInitialize)(this.marginBottom)).BeginInit();
			this.SuspendLayout();
			// 
			// backgroundButton
			// 
			this.backgroundButton.Location = new System.Drawing.Point(112, 268);
			this.backgroundButton.Name = "backgroundButton";
			this.backgroundButton.Size = new System.Drawing.Size(88, 23);
			this.backgroundButton.TabIndex = 29;
			this.backgroundButton.Text = "&Background...";
			this.backgroundButton.Click += new System.EventHandler(this.backgroundButton_Click);
			// 
			// heightEdit
			// 
			this.heightEdit.Location = new System.Drawing.Point(120, 112);
			this.heightEdit.Maximum = new System.Decimal(new int[] {
																															 10000,
																															 0,
																															 0,
																															 0});
			this.heightEdit.Name = "heightEdit";
			this.heightEdit.Size = new System.Drawing.Size(64, 20);
			this.heightEdit.TabIndex = 8;
			this.heightEdit.ValueChanged += new System.EventHandler(this.heightEdit_ValueChanged);
			this.heightEdit.Leave += new System.EventHandler(this.heightEdit_Leave);
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(76, 116);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(40, 16);
			this.label5.TabIndex = 7;
			this.label5.Text = "&Height:";
			this.label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// widthEdit
			// 
			this.widthEdit.Location = new System.Drawing.Point(120, 88);
			this.widthEdit.Maximum = new System.Decimal(new int[] {
																														10000,
																														0,
																														0,
																														0});
			this.widthEdit.Name = "widthEdit";
			this.widthEdit.Size = new System.Drawing.Size(64, 20);
			this.widthEdit.TabIndex = 6;
			this.widthEdit.ValueChanged += new System.EventHandler(this.widthEdit_ValueChanged);
			this.widthEdit.Leave += new System.EventHandler(this.widthEdit_Leave);
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(76, 92);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(40, 16);
			this.label4.TabIndex = 5;
			this.label4.Text = "&Width:";
			this.label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// yLocationEdit
			// 
			this.yLocationEdit.Location = new System.Drawing.Point(120, 56);
			this.yLocationEdit.Maximum = new System.Decimal(new int[] {
																															10000,
																															0,
																															0,
																															0});
			this.yLocationEdit.Minimum = new System.Decimal(new int[] {
																															10000,
																															0,
																															0,
																															-2147483648});
			this.yLocationEdit.Name = "yLocationEdit";
			this.yLocationEdit.Size = new System.Drawing.Size(64, 20);
			this.yLocationEdit.TabIndex = 4;
			this.yLocationEdit.ValueChanged += new System.EventHandler(this.yLocationEdit_ValueChanged);
			this.yLocationEdit.Leave += new System.EventHandler(this.yLocationEdit_Leave);
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(52, 60);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(64, 16);
			this.label3.TabIndex = 3;
			this.label3.Text = "&Y Location:";
			this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// xLocationEdit
			// 
			this.xLocationEdit.Location = new System.Drawing.Point(120, 32);
			this.xLocationEdit.Maximum = new System.Decimal(new int[] {
																															10000,
																															0,
																															0,
																															0});
			this.xLocationEdit.Minimum = new System.Decimal(new int[] {
																															10000,
																															0,
																															0,
																															-2147483648});
			this.xLocationEdit.Name = "xLocationEdit";
			this.xLocationEdit.Size = new System.Drawing.Size(64, 20);
			this.xLocationEdit.TabIndex = 2;
			this.xLocationEdit.ValueChanged += new System.EventHandler(this.xLocationEdit_ValueChanged);
			this.xLocationEdit.Leave += new System.EventHandler(this.xLocationEdit_Leave);
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(52, 36);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(64, 16);
			this.label2.TabIndex = 1;
			this.label2.Text = "&X Location:";
			this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// autoTextColor
			// 
			this.autoTextColor.Location = new System.Drawing.Point(256, 188);
			this.autoTextColor.Name = "autoTextColor";
			this.autoTextColor.Size = new System.Drawing.Size(116, 24);
			this.autoTextColor.TabIndex = 27;
			this.autoTextColor.Text = "&Auto Text Color";
			this.autoTextColor.CheckedChanged += new System.EventHandler(this.autoTextColor_CheckedChanged);
			// 
			// displayHorizontal
			// 
			this.displayHorizontal.Location = new System.Drawing.Point(256, 216);
			this.displayHorizontal.Name = "displayHorizontal";
			this.displayHorizontal.Size = new System.Drawing.Size(124, 24);
			this.displayHorizontal.TabIndex = 28;
			this.displayHorizontal.Text = "&Display Horizontal";
			this.displayHorizontal.CheckedChanged += new System.EventHandler(this.displayHorizontal_CheckedChanged);
			// 
			// numColumns
			// 
			this.numColumns.Location = new System.Drawing.Point(312, 148);
			this.numColumns.Minimum = new System.Decimal(new int[] {
																															 1,
																															 0,
																															 0,
																															 0});
			this.numColumns.Name = "numColumns";
			this.numColumns.Size = new System.Drawing.Size(64, 20);
			this.numColumns.TabIndex = 26;
			this.numColumns.Value = new System.Decimal(new int[] {
																														 1,
																														 0,
																														 0,
																														 0});
			this.numColumns.ValueChanged += new System.EventHandler(this.numColumns_ValueChanged);
			this.numColumns.Leave += new System.EventHandler(this.numColumns_Leave);
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(256, 152);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(52, 16);
			this.label1.TabIndex = 25;
			this.label1.Text = "&Columns:";
			this.label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// boxHeight
			// 
			this.boxHeight.Location = new System.Drawing.Point(312, 116);
			this.boxHeight.Maximum = new System.Decimal(new int[] {
																														10000,
																														0,
																														0,
																														0});
			this.boxHeight.Name = "boxHeight";
			this.boxHeight.Size = new System.Drawing.Size(64, 20);
			this.boxHeight.TabIndex = 24;
			this.boxHeight.ValueChanged += new System.EventHandler(this.boxHeight_ValueChanged);
			this.boxHeight.Leave += new System.EventHandler(this.boxHeight_Leave);
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(244, 120);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(64, 16);
			this.label6.TabIndex = 23;
			this.label6.Text = "Bo&x Height:";
			this.label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// boxWidth
			// 
			this.boxWidth.Location = new System.Drawing.Point(312, 92);
			this.boxWidth.Maximum = new System.Decimal(new int[] {
																													   10000,
																													   0,
																													   0,
																													   0});
			this.boxWidth.Name = "boxWidth";
			this.boxWidth.Size = new System.Drawing.Size(64, 20);
			this.boxWidth.TabIndex = 22;
			this.boxWidth.ValueChanged += new System.EventHandler(this.boxWidth_ValueChanged);
			this.boxWidth.Leave += new System.EventHandler(this.boxWidth_Leave);
			// 
			// label7
			// 
			this.label7.Location = new System.Drawing.Point(248, 96);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(60, 16);
			this.label7.TabIndex = 21;
			this.label7.Text = "B&ox Width:";
			this.label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// marginLeft
			// 
			this.marginLeft.Location = new System.Drawing.Point(120, 144);
			this.marginLeft.Maximum = new System.Decimal(new int[] {
																														 10000,
																														 0,
																														 0,
																														 0});
			this.marginLeft.Name = "marginLeft";
			this.marginLeft.Size = new System.Drawing.Size(64, 20);
			this.marginLeft.TabIndex = 10;
			this.marginLeft.ValueChanged += new System.EventHandler(this.marginLeft_ValueChanged);
			this.marginLeft.Leave += new System.EventHandler(this.marginLeft_Leave);
			// 
			// label8
			// 
			this.label8.Location = new System.Drawing.Point(52, 148);
			this.label8.Name = "label8";
			this.label8.Size = new System.Drawing.Size(64, 16);
			this.label8.TabIndex = 9;
			this.label8.Text = "&Margin Left:";
			this.label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// marginRight
			// 
			this.marginRight.Location = new System.Drawing.Point(120, 168);
			this.marginRight.Maximum = new System.Decimal(new int[] {
																														  10000,
																														  0,
																														  0,
																														  0});
			this.marginRight.Name = "marginRight";
			this.marginRight.Size = new System.Drawing.Size(64, 20);
			this.marginRight.TabIndex = 12;
			this.marginRight.ValueChanged += new System.EventHandler(this.marginRight_ValueChanged);
			this.marginRight.Leave += new System.EventHandler(this.marginRight_Leave);
			// 
			// label9
			// 
			this.label9.Location = new System.Drawing.Point(44, 172);
			this.label9.Name = "label9";
			this.label9.Size = new System.Drawing.Size(72, 16);
			this.label9.TabIndex = 11;
			this.label9.Text = "Ma&rgin Right:";
			this.label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// marginTop
			// 
			this.marginTop.Location = new System.Drawing.Point(120, 192);
			this.marginTop.Maximum = new System.Decimal(new int[] {
																														10000,
																														0,
																														0,
																														0});
			this.marginTop.Name = "marginTop";
			this.marginTop.Size = new System.Drawing.Size(64, 20);
			this.marginTop.TabIndex = 14;
			this.marginTop.ValueChanged += new System.EventHandler(this.marginTop_ValueChanged);
			this.marginTop.Leave += new System.EventHandler(this.marginTop_Leave);
			// 
			// label10
			// 
			this.label10.Location = new System.Drawing.Point(48, 196);
			this.label10.Name = "label10";
			this.label10.Size = new System.Drawing.Size(68, 16);
			this.label10.TabIndex = 13;
			this.label10.Text = "Mar&gin Top:";
			this.label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// marginBottom
			// 
			this.marginBottom.Location = new System.Drawing.Point(120, 216);
			this.marginBottom.Maximum = new System.Decimal(new int[] {
																														   10000,
																														   0,
																														   0,
																														   0});
			this.marginBottom.Name = "marginBottom";
			this.marginBottom.Size = new System.Drawing.Size(64, 20);
			this.marginBottom.TabIndex = 16;
			this.marginBottom.ValueChanged += new System.EventHandler(this.marginBottom_ValueChanged);
			this.marginBottom.Leave += new System.EventHandler(this.marginBottom_Leave);
			// 
			// label11
			// 
			this.label11.Location = new System.Drawing.Point(32, 220);
			this.label11.Name = "label11";
			this.label11.Size = new System.Drawing.Size(84, 16);
			this.label11.TabIndex = 15;
			this.label11.Text = "Marg&in Bottom:";
			this.label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// textFormat
			// 
			this.textFormat.Location = new System.Drawing.Point(216, 268);
			this.textFormat.Name = "textFormat";
			this.textFormat.Size = new System.Drawing.Size(88, 23);
			this.textFormat.TabIndex = 30;
			this.textFormat.Text = "&Text Format...";
			this.textFormat.Click += new System.EventHandler(this.textFormat_Click);
			// 
			// boxMode
			// 
			this.boxMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.boxMode.Location = new System.Drawing.Point(312, 32);
			this.boxMode.Name = "boxMode";
			this.boxMode.Size = new System.Drawing.Size(92, 21);
			this.boxMode.TabIndex = 18;
			this.boxMode.SelectedIndexChanged += new System.EventHandler(this.boxMode_SelectedIndexChanged);
			// 
			// label12
			// 
			this.label12.Location = new System.Drawing.Point(244, 36);
			this.label12.Name = "label12";
			this.label12.Size = new System.Drawing.Size(64, 16);
			this.label12.TabIndex = 17;
			this.label12.Text = "Box Mod&e:";
			this.label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// label13
			// 
			this.label13.Location = new System.Drawing.Point(228, 64);
			this.label13.Name = "label13";
			this.label13.Size = new System.Drawing.Size(80, 16);
			this.label13.TabIndex = 19;
			this.label13.Text = "Box Alig&nment:";
			this.label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// boxAlignment
			// 
			this.boxAlignment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.boxAlignment.Location = new System.Drawing.Point(312, 60);
			this.boxAlignment.Name = "boxAlignment";
			this.boxAlignment.Size = new System.Drawing.Size(92, 21);
			this.boxAlignment.TabIndex = 20;
			this.boxAlignment.SelectedIndexChanged += new System.EventHandler(this.boxAlignment_SelectedIndexChanged);
			// 
			// groupBox1
			// 
			this.groupBox1.Location = new System.Drawing.Point(20, 8);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(184, 244);
			this.groupBox1.TabIndex = 44;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Position and Sizes";
			// 
			// groupBox2
			// 
			this.groupBox2.Location = new System.Drawing.Point(216, 8);
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.Size = new System.Drawing.Size(196, 244);
			this.groupBox2.TabIndex = 45;
			this.groupBox2.TabStop = false;
			this.groupBox2.Text = "Boxes and Format";
			// 
			// LegendPage
			// 
			this.Controls.Add(this.label13);
			this.Controls.Add(this.boxAlignment);
			this.Controls.Add(this.label12);
			this.Controls.Add(this.boxMode);
			this.Controls.Add(this.textFormat);
			this.Controls.Add(this.marginBottom);
			this.Controls.Add(this.label11);
			this.Controls.Add(this.marginTop);
			this.Controls.Add(this.label10);
			this.Controls.Add(this.marginRight);
			this.Controls.Add(this.label9);
			this.Controls.Add(this.marginLeft);
			this.Controls.Add(this.label8);
			this.Controls.Add(this.boxHeight);
			this.Controls.Add(this.label6);
			this.Controls.Add(this.boxWidth);
			this.Controls.Add(this.label7);
			this.Controls.Add(this.numColumns);
			this.Controls.Add(this.label1);
			this.Controls.Add(this.displayHorizontal);
			this.Controls.Add(this.autoTextColor);
			this.Controls.Add(this.backgroundButton);
			this.Controls.Add(this.heightEdit);
			this.Controls.Add(this.label5);
			this.Controls.Add(this.widthEdit);
			this.Controls.Add(this.label4);
			this.Controls.Add(this.yLocationEdit);
			this.Controls.Add(this.label3);
			this.Controls.Add(this.xLocationEdit);
			this.Controls.Add(this.label2);
			this.Controls.Add(this.groupBox1);
			this.Controls.Add(this.groupBox2);
			this.Name = "LegendPage";
			this.Size = new System.Drawing.Size(500, 430);
			((System.ComponentModel.ISupportInitialize)(this.heightEdit)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.widthEdit)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.yLocationEdit)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.xLocationEdit)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.numColumns)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.boxHeight)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.boxWidth)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.marginLeft)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.marginRight)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.marginTop)).EndInit();
			((System.ComponentModel.ISupportInitialize)(this.marginBottom)).EndInit();
			this.ResumeLayout(false);
		}
		#endregion

		/// <summary>
		/// Skipped while the page loads, since the check box then only mirrors the legend's current
		/// flag.
		/// </summary>
		private void autoTextColor_CheckedChanged(object sender, System.EventArgs e) {
			if (!initializingPage)
				chart.Legend.AutoTextColor = autoTextColor.Checked;
		}

		/// <summary>
		/// Location is rebuilt from both editors, so changing X keeps the current Y; X 30 with Y 50
		/// gives Point(30, 50). The cast to int drops any fraction.
		/// </summary>
		private void xLocationEdit_ValueChanged(object sender, System.EventArgs e) {
			if (!initializingPage)
				chart.Legend.Location = new Point((int)xLocationEdit.Value, (int)yLocationEdit.Value);
		}

		private void yLocationEdit_ValueChanged(object sender, System.EventArgs e) {
			if (!initializingPage)
				chart.Legend.Location = new Point((int)xLocationEdit.Value, (int)yLocationEdit.Value);
		}

		/// <summary>
		/// Size is written as a width and height pair, like location, so both editors always go
		/// together.
		/// </summary>
		private void widthEdit_ValueChanged(object sender, System.EventArgs e) {
			if (!initializingPage)
				chart.Legend.Size = new Size((int)widthEdit.Value, (int)heightEdit.Value);
		}

		private void heightEdit_ValueChanged(object sender, System.EventArgs e) {
			if (!initializingPage)
				chart.Legend.Size = new Size((int)widthEdit.Value, (int)heightEdit.Value);
		}

		/// <summary>
		/// The Leave handlers repeat the write without consulting initializingPage, so leaving an
		/// editor always pushes its current value to the legend.
		/// </summary>
		private void xLocationEdit_Leave(object sender, System.EventArgs e) {
			chart.Legend.Location = new Point((int)xLocationEdit.Value, (int)yLocationEdit.Value);
		}

		private void yLocationEdit_Leave(object sender, System.EventArgs e) {
			chart.Legend.Location = new Point((int)xLocationEdit.Value, (int)yLocationEdit.Value);
		}

		private void widthEdit_Leave(object sender, System.EventArgs e) {
			chart.Legend.Size = new Size((int)widthEdit.Value, (int)heightEdit.Value);
		}

		private void heightEdit_Leave(object sender, System.EventArgs e) {
			chart.Legend.Size = new Size((int)widthEdit.Value, (int)heightEdit.Value);
		}

		/// <summary>
		/// Same guarded pattern as autoTextColor_CheckedChanged.
		/// </summary>
		private void displayHorizontal_CheckedChanged(object sender, System.EventArgs e) {
			if (!initializingPage)
				chart.Legend.DisplayHorizontal = displayHorizontal.Checked;
		}

    /// <summary>
    /// NumberOfColumns never goes below 1 here, because the control's Minimum is 1; numColumns is
    /// loaded from the legend in InitPage.
    /// </summary>
    private void numColumns_Leave(object sender, System.EventArgs e) {
      chart.Legend.NumberOfColumns = (int)numColumns.Value;
    }

    /// <summary>
    /// Guarded like the other ValueChanged handlers; numColumns_Leave repeats the write without the
    /// guard.
    /// </summary>
    private void numColumns_ValueChanged(object sender, System.EventArgs e) {
			if (!initializingPage)
				chart.Legend.NumberOfColumns = (int)numColumns.Value;
		}

		/// <summary>
		/// BoxSize is written as a pair from boxWidth and boxHeight, each limited to 0 to 10000.
		/// </summary>
		private void boxWidth_ValueChanged(object sender, System.EventArgs e) {
			if (!initializingPage)
				chart.Legend.BoxSize = new Size((int)boxWidth.Value, (int)boxHeight.Value);
		}

		private void boxWidth_Leave(object sender, System.EventArgs e) {
			chart.Legend.BoxSize = new Size((int)boxWidth.Value, (int)boxHeight.Value);
		}

		private void boxHeight_ValueChanged(object sender, System.EventArgs e) {
			if (!initializingPage)
				chart.Legend.BoxSize = new Size((int)boxWidth.Value, (int)boxHeight.Value);
		}

		private void boxHeight_Leave(object sender, System.EventArgs e) {
			chart.Legend.BoxSize = new Size((int)boxWidth.Value, (int)boxHeight.Value);
		}

		/// <summary>
		/// Margins are written one side at a time, each from its own editor, unlike the paired
		/// location and size values.
		/// </summary>
		private void marginLeft_Leave(object sender, System.EventArgs e) {
			chart.Legend.MarginLeft = (int)marginLeft.Value;
		}

		private void marginLeft_ValueChanged(object sender, System.EventArgs e) {
			if (!initializingPage)
				chart.Legend.MarginLeft = (int)marginLeft.Value;
		}

		private void marginRight_Leave(object sender, System.EventArgs e) {
			chart.Legend.MarginRight = (int)marginRight.Value;
		}

		private void marginRight_ValueChanged(object sender, System.EventArgs e) {
			if (!initializingPage)
				chart.Legend.MarginRight = (int)marginRight.Value;
		}

		private void marginTop_Leave(object sender, System.EventArgs e) {
			chart.Legend.MarginTop = (int)marginTop.Value;
		}

		private void marginTop_ValueChanged(object sender, System.EventArgs e) {
			if (!initializingPage)
				chart.Legend.MarginTop = (int)marginTop.Value;
		}

		private void marginBottom_Leave(object sender, System.EventArgs e) {
			chart.Legend.MarginBottom = (int)marginBottom.Value;
		}

		private void marginBottom_ValueChanged(object sender, System.EventArgs e) {
			if (!initializingPage)
				chart.Legend.MarginBottom = (int)marginBottom.Value;
		}

		/// <summary>
		/// Reads the enum from Items rather than mapping SelectedIndex, so it does not depend on
		/// the switch in InitPage; the DropDownList style means users can only pick listed items.
		/// </summary>
		private void boxMode_SelectedIndexChanged(object sender, System.EventArgs e) {
			if (!initializingPage)
				chart.Legend.BoxMode = (LegendBoxMode)boxMode.Items[boxMode.SelectedIndex];
		}

		private void boxAlignment_SelectedIndexChanged(object sender, System.EventArgs e) {
			if (!initializingPage)
				chart.Legend.BoxAlignment = (LegendBoxAlignment)boxAlignment.Items[boxAlignment.SelectedIndex];
		}

		/// <summary>
		/// Passes the legend's Background to the dialog and shows it modally over this page;
		/// nothing on this page is reloaded afterward.
		/// </summary>
		private void backgroundButton_Click(object sender, System.EventArgs e) {
			BackgroundDlg dlg = new BackgroundDlg(chart.Legend.Background);
			dlg.ShowDialog(this);
		}

		/// <summary>
		/// Same pattern for the legend's TextFormat.
		/// </summary>
		private void textFormat_Click(object sender, System.EventArgs e) {
			TextFormatDlg dlg = new TextFormatDlg(chart.Legend.TextFormat);
			dlg.ShowDialog(this);
		}

		/// <summary>
		/// Refreshes only the four location and size editors, guarded so the reload does not write
		/// back; the other editors keep what they last showed. It needs InitPage to have set chart,
		/// and the range limits noted in InitPage apply here too.
		/// </summary>
		public void UpdatePage() {
			initializingPage = true;
			xLocationEdit.Value = chart.Legend.Location.X;
			yLocationEdit.Value = chart.Legend.Location.Y;
			widthEdit.Value = chart.Legend.Size.Width;
			heightEdit.Value = chart.Legend.Size.Height;
			initializingPage = false;
		}
	}
}
