using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting {
	public partial class AxisPage : TabPage, IPropertyPage {
		private void InitializeComponent() {
			this.marginBottom = new System.Windows.Forms.NumericUpDown();
			this.label11 = new System.Windows.Forms.Label();
			this.marginTop = new System.Windows.Forms.NumericUpDown();
			this.label10 = new System.Windows.Forms.Label();
			this.marginRight = new System.Windows.Forms.NumericUpDown();
			this.label9 = new System.Windows.Forms.Label();
			this.marginLeft = new System.Windows.Forms.NumericUpDown();
			this.label8 = new System.Windows.Forms.Label();
			this.heightEdit = new System.Windows.Forms.NumericUpDown();
			this.label5 = new System.Windows.Forms.Label();
			this.widthEdit = new System.Windows.Forms.NumericUpDown();
			this.label4 = new System.Windows.Forms.Label();
			this.yLocationEdit = new System.Windows.Forms.NumericUpDown();
			this.label3 = new System.Windows.Forms.Label();
			this.xLocationEdit = new System.Windows.Forms.NumericUpDown();
			this.label2 = new System.Windows.Forms.Label();
			this.tabControl1 = new System.Windows.Forms.TabControl();
			this.tabPageXAxis = new System.Windows.Forms.TabPage();
			this.label1 = new System.Windows.Forms.Label();
			this.minorTicksX = new System.Windows.Forms.NumericUpDown();
			this.label18 = new System.Windows.Forms.Label();
			this.tickCountX = new System.Windows.Forms.NumericUpDown();
			this.label19 = new System.Windows.Forms.Label();
			this.tickIntervalX = new System.Windows.Forms.NumericUpDown();
			this.label20 = new System.Windows.Forms.Label();
			this.tickModeX = new System.Windows.Forms.ComboBox();
			this.label21 = new System.Windows.Forms.Label();
			this.userMaxX = new System.Windows.Forms.NumericUpDown();
			this.userMinX = new System.Windows.Forms.NumericUpDown();
			this.label22 = new System.Windows.Forms.Label();
			this.label23 = new System.Windows.Forms.Label();
			this.scaleX = new System.Windows.Forms.ComboBox();
			this.label24 = new System.Windows.Forms.Label();
			this.groupBox4 = new System.Windows.Forms.GroupBox();
			this.groupBox5 = new System.Windows.Forms.GroupBox();
			this.tabPageYAxis = new System.Windows.Forms.TabPage();
			this.label17 = new System.Windows.Forms.Label();
			this.minorTicksY = new System.Windows.Forms.NumericUpDown();
			this.label16 = new System.Windows.Forms.Label();
			this.tickCountY = new System.Windows.Forms.NumericUpDown();
			this.label15 = new System.Windows.Forms.Label();
			this.tickIntervalY = new System.Windows.Forms.NumericUpDown();
			this.label14 = new System.Windows.Forms.Label();
			this.tickModeY = new System.Windows.Forms.ComboBox();
			this.label13 = new System.Windows.Forms.Label();
			this.userMaxY = new System.Windows.Forms.NumericUpDown();
			this.userMinY = new System.Windows.Forms.NumericUpDown();
			this.label12 = new System.Windows.Forms.Label();
			this.label7 = new System.Windows.Forms.Label();
			this.scaleY = new System.Windows.Forms.ComboBox();
			this.label6 = new System.Windows.Forms.Label();
			this.groupBox1 = new System.Windows.Forms.GroupBox();
			this.groupBox2 = new System.Windows.Forms.GroupBox();
			this.tabPage3DXAxis = new System.Windows.Forms.TabPage();
			this.label41 = new System.Windows.Forms.Label();
			this.minorTicks3DX = new System.Windows.Forms.NumericUpDown();
			this.label42 = new System.Windows.Forms.Label();
			this.tickCount3DX = new System.Windows.Forms.NumericUpDown();
			this.label43 = new System.Windows.Forms.Label();
			this.tickInterval3DX = new System.Windows.Forms.NumericUpDown();
			this.label44 = new System.Windows.Forms.Label();
			this.tickMode3DX = new System.Windows.Forms.ComboBox();
			this.label45 = new System.Windows.Forms.Label();
			this.userMax3DX = new System.Windows.Forms.NumericUpDown();
			this.userMin3DX = new System.Windows.Forms.NumericUpDown();
			this.lb2 = new System.Windows.Forms.Label();
			this.label47 = new System.Windows.Forms.Label();
			this.scale3DX = new System.Windows.Forms.ComboBox();
			this.lb1 = new System.Windows.Forms.Label();
			this.groupBox10 = new System.Windows.Forms.GroupBox();
			this.groupBox11 = new System.Windows.Forms.GroupBox();
			this.tabPage3DYAxis = new System.Windows.Forms.TabPage();
			this.label46 = new System.Windows.Forms.Label();
			this.minorTicks3DY = new System.Windows.Forms.NumericUpDown();
			this.label48 = new System.Windows.Forms.Label();
			this.tickCount3DY = new System.Windows.Forms.NumericUpDown();
			this.label49 = new System.Windows.Forms.Label();
			this.tickInterval3DY = new System.Windows.Forms.NumericUpDown();
			this.label50 = new System.Windows.Forms.Label();
			this.tickMode3DY = new System.Windows.Forms.ComboBox();
			this.label51 = new System.Windows.Forms.Label();
			this.userMax3DY = new System.Windows.Forms.NumericUpDown();
			this.userMin3DY = new System.Windows.Forms.NumericUpDown();
			this.label52 = new System.Windows.Forms.Label();
			this.label53 = new System.Windows.Forms.Label();
			this.scale3DY = new System.Windows.Forms.ComboBox();
			this.label54 = new System.Windows.Forms.Label();
			this.groupBox12 = new System.Windows.Forms.GroupBox();
			this.groupBox13 = new System.Windows.Forms.GroupBox();
			this.tabPage3DZAxis = new System.Windows.Forms.TabPage();
			this.label55 = new System.Windows.Forms.Label();
			this.minorTicks3DZ = new System.Windows.Forms.NumericUpDown();
			this.label56 = new System.Windows.Forms.Label();
			this.tickCount3DZ = new System.Windows.Forms.NumericUpDown();
			this.label57 = new System.Windows.Forms.Label();
			this.tickInterval3DZ = new System.Windows.Forms.NumericUpDown();
			this.label58 = new System.Windows.Forms.Label();
			this.tickMode3DZ = new System.Windows.Forms.ComboBox();
			this.label59 = new System.Windows.Forms.Label();
			this.userMax3DZ = new System.Windows.Forms.NumericUpDown();
			this.userMin3DZ = new System.Windows.Forms.NumericUpDown();
			this.label60 = new System.Windows.Forms.Label();
			this.label61 = new System.Windows.Forms.Label();
			this.scale3DZ = new System.Windows.Forms.ComboBox();
			this.label62 = new System.Windows.Forms.Label();
			this.groupBox14 = new System.Windows.Forms.GroupBox();
			this.groupBox15 = new System.Windows.Forms.GroupBox();
			this.tabPageAngularAxis = new System.Windows.Forms.TabPage();
			this.degPerRevAngular = new System.Windows.Forms.NumericUpDown();
			this.label77 = new System.Windows.Forms.Label();
			this.axisPosAngular = new System.Windows.Forms.ComboBox();
			this.label65 = new System.Windows.Forms.Label();
			this.minorTicksAngular = new System.Windows.Forms.NumericUpDown();
			this.label71 = new System.Windows.Forms.Label();
			this.tickIntervalAngular = new System.Windows.Forms.NumericUpDown();
			this.label72 = new System.Windows.Forms.Label();
			this.tickModeAngular = new System.Windows.Forms.ComboBox();
			this.label73 = new System.Windows.Forms.Label();
			this.userMaxAngular = new System.Windows.Forms.NumericUpDown();
			this.userMinAngular = new System.Windows.Forms.NumericUpDown();
			this.label74 = new System.Windows.Forms.Label();
			this.label75 = new System.Windows.Forms.Label();
			this.scaleAngular = new System.Windows.Forms.ComboBox();
			this.label76 = new System.Windows.Forms.Label();
			this.groupBox18 = new System.Windows.Forms.GroupBox();
			this.groupBox19 = new System.Windows.Forms.GroupBox();
			this.tabPageRadialAxis = new System.Windows.Forms.TabPage();
			this.axisPosRadial = new System.Windows.Forms.ComboBox();
			this.label63 = new System.Windows.Forms.Label();
			this.minorTicksRadial = new System.Windows.Forms.NumericUpDown();
			this.label64 = new System.Windows.Forms.Label();
			this.tickIntervalRadial = new System.Windows.Forms.NumericUpDown();
			this.label66 = new System.Windows.Forms.Label();
			this.tickModeRadial = new System.Windows.Forms.ComboBox();
			this.label67 = new System.Windows.Forms.Label();
			this.userMaxRadial = new System.Windows.Forms.NumericUpDown();
			this.userMinRadial = new System.Windows.Forms.NumericUpDown();
			this.label68 = new System.Windows.Forms.Label();
			this.label69 = new System.Windows.Forms.Label();
			this.scaleRadial = new System.Windows.Forms.ComboBox();
			this.label70 = new System.Windows.Forms.Label();
			this.groupBox16 = new System.Windows.Forms.GroupBox();
			this.groupBox17 = new System.Windows.Forms.GroupBox();
			this.tabPageXPrimeAxis = new System.Windows.Forms.TabPage();
			this.label25 = new System.Windows.Forms.Label();
			this.minorTicksXPrime = new System.Windows.Forms.NumericUpDown();
			this.label26 = new System.Windows.Forms.Label();
			this.tickCountXPrime = new System.Windows.Forms.NumericUpDown();
			this.label27 = new System.Windows.Forms.Label();
			this.tickIntervalXPrime = new System.Windows.Forms.NumericUpDown();
			this.label28 = new System.Windows.Forms.Label();
			this.tickModeXPrime = new System.Windows.Forms.ComboBox();
			this.label29 = new System.Windows.Forms.Label();
			this.userMaxXPrime = new System.Windows.Forms.NumericUpDown();
			this.userMinXPrime = new System.Windows.Forms.NumericUpDown();
			this.label30 = new System.Windows.Forms.Label();
			this.label31 = new System.Windows.Forms.Label();
			this.scaleXPrime = new System.Windows.Forms.ComboBox();
			this.label32 = new System.Windows.Forms.Label();
			this.groupBox6 = new System.Windows.Forms.GroupBox();
			this.groupBox7 = new System.Windows.Forms.GroupBox();
			this.tabPageYPrimeAxis = new System.Windows.Forms.TabPage();
			this.label33 = new System.Windows.Forms.Label();
			this.minorTicksYPrime = new System.Windows.Forms.NumericUpDown();
			this.label34 = new System.Windows.Forms.Label();
			this.tickCountYPrime = new System.Windows.Forms.NumericUpDown();
			this.label35 = new System.Windows.Forms.Label();
			this.tickIntervalYPrime = new System.Windows.Forms.NumericUpDown();
			this.label36 = new System.Windows.Forms.Label();
			this.tickModeYPrime = new System.Windows.Forms.ComboBox();
			this.label37 = new System.Windows.Forms.Label();
			this.userMaxYPrime = new System.Windows.Forms.NumericUpDown();
			this.userMinYPrime = new System.Windows.Forms.NumericUpDown();
			this.label38 = new System.Windows.Forms.Label();
			this.label39 = new System.Windows.Forms.Label();
			this.scaleYPrime = new System.Windows.Forms.ComboBox();
			this.label40 = new System.Windows.Forms.Label();
			this.groupBox8 = new System.Windows.Forms.GroupBox();
			this.groupBox9 = new System.Windows.Forms.GroupBox();
			this.groupBox3 = new System.Windows.Forms.GroupBox();
			this.backgroundButton = new System.Windows.Forms.Button();
			this.limitLineMode = new System.Windows.Forms.ComboBox();
			this.label78 = new System.Windows.Forms.Label();
			this.label79 = new System.Windows.Forms.Label();
			this.label80 = new System.Windows.Forms.Label();
			this.highValue = new System.Windows.Forms.NumericUpDown();
			this.lowValue = new System.Windows.Forms.NumericUpDown();
			((ISupportInitialize)(marginBottom)).BeginInit();
			((ISupportInitialize)(marginTop)).BeginInit();
			((ISupportInitialize)(marginRight)).BeginInit();
			((ISupportInitialize)(marginLeft)).BeginInit();
			((ISupportInitialize)(heightEdit)).BeginInit();
			((ISupportInitialize)(widthEdit)).BeginInit();
			((ISupportInitialize)(yLocationEdit)).BeginInit();
			((ISupportInitialize)(xLocationEdit)).BeginInit();
			tabControl1.SuspendLayout();
			tabPageXAxis.SuspendLayout();
			((ISupportInitialize)(minorTicksX)).BeginInit();
			((ISupportInitialize)(tickCountX)).BeginInit();
			((ISupportInitialize)(tickIntervalX)).BeginInit();
			((ISupportInitialize)(userMaxX)).BeginInit();
			((ISupportInitialize)(userMinX)).BeginInit();
			tabPageYAxis.SuspendLayout();
			((ISupportInitialize)(minorTicksY)).BeginInit();
			((ISupportInitialize)(tickCountY)).BeginInit();
			((ISupportInitialize)(tickIntervalY)).BeginInit();
			((ISupportInitialize)(userMaxY)).BeginInit();
			((ISupportInitialize)(userMinY)).BeginInit();
			tabPage3DXAxis.SuspendLayout();
			((ISupportInitialize)(minorTicks3DX)).BeginInit();
			((ISupportInitialize)(tickCount3DX)).BeginInit();
			((ISupportInitialize)(tickInterval3DX)).BeginInit();
			((ISupportInitialize)(userMax3DX)).BeginInit();
			((ISupportInitialize)(userMin3DX)).BeginInit();
			tabPage3DYAxis.SuspendLayout();
			((ISupportInitialize)(minorTicks3DY)).BeginInit();
			((ISupportInitialize)(tickCount3DY)).BeginInit();
			((ISupportInitialize)(tickInterval3DY)).BeginInit();
			((ISupportInitialize)(userMax3DY)).BeginInit();
			((ISupportInitialize)(userMin3DY)).BeginInit();
			tabPage3DZAxis.SuspendLayout();
			((ISupportInitialize)(minorTicks3DZ)).BeginInit();
			((ISupportInitialize)(tickCount3DZ)).BeginInit();
			((ISupportInitialize)(tickInterval3DZ)).BeginInit();
			((ISupportInitialize)(userMax3DZ)).BeginInit();
			((ISupportInitialize)(userMin3DZ)).BeginInit();
			tabPageAngularAxis.SuspendLayout();
			((ISupportInitialize)(degPerRevAngular)).BeginInit();
			((ISupportInitialize)(minorTicksAngular)).BeginInit();
			((ISupportInitialize)(tickIntervalAngular)).BeginInit();
			((ISupportInitialize)(userMaxAngular)).BeginInit();
			((ISupportInitialize)(userMinAngular)).BeginInit();
			tabPageRadialAxis.SuspendLayout();
			((ISupportInitialize)(minorTicksRadial)).BeginInit();
			((ISupportInitialize)(tickIntervalRadial)).BeginInit();
			((ISupportInitialize)(userMaxRadial)).BeginInit();
			((ISupportInitialize)(userMinRadial)).BeginInit();
			tabPageXPrimeAxis.SuspendLayout();
			((ISupportInitialize)(minorTicksXPrime)).BeginInit();
			((ISupportInitialize)(tickCountXPrime)).BeginInit();
			((ISupportInitialize)(tickIntervalXPrime)).BeginInit();
			((ISupportInitialize)(userMaxXPrime)).BeginInit();
			((ISupportInitialize)(userMinXPrime)).BeginInit();
			tabPageYPrimeAxis.SuspendLayout();
			((ISupportInitialize)(minorTicksYPrime)).BeginInit();
			((ISupportInitialize)(tickCountYPrime)).BeginInit();
			((ISupportInitialize)(tickIntervalYPrime)).BeginInit();
			((ISupportInitialize)(userMaxYPrime)).BeginInit();
			((ISupportInitialize)(userMinYPrime)).BeginInit();
			((ISupportInitialize)(highValue)).BeginInit();
			((ISupportInitialize)(lowValue)).BeginInit();
			this.SuspendLayout();
			// 
			// marginBottom
			// 
			this.marginBottom.Location = new System.Drawing.Point(248, 112);
			this.marginBottom.Maximum = new decimal(new int[] {10000,0,0,0});
			this.marginBottom.Name = "marginBottom";
			this.marginBottom.Size = new System.Drawing.Size(64, 20);
			this.marginBottom.TabIndex = 16;
			this.marginBottom.ValueChanged += new System.EventHandler(this.marginBottom_ValueChanged);
			this.marginBottom.Leave += new System.EventHandler(this.marginBottom_Leave);
			// 
			// label11
			// 
			this.label11.Location = new System.Drawing.Point(160, 112);
			this.label11.Name = "label11";
			this.label11.Size = new System.Drawing.Size(84, 16);
			this.label11.TabIndex = 15;
			this.label11.Text = "Marg&in Bottom:";
			this.label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// marginTop
			// 
			this.marginTop.Location = new System.Drawing.Point(248, 88);
			this.marginTop.Maximum = new decimal(new int[] {10000,0,0,0});
			this.marginTop.Name = "marginTop";
			this.marginTop.Size = new System.Drawing.Size(64, 20);
			this.marginTop.TabIndex = 14;
			this.marginTop.ValueChanged += new System.EventHandler(this.marginTop_ValueChanged);
			this.marginTop.Leave += new System.EventHandler(this.marginTop_Leave);
			// 
			// label10
			// 
			this.label10.Location = new System.Drawing.Point(176, 88);
			this.label10.Name = "label10";
			this.label10.Size = new System.Drawing.Size(68, 16);
			this.label10.TabIndex = 13;
			this.label10.Text = "Mar&gin Top:";
			this.label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// marginRight
			// 
			this.marginRight.Location = new System.Drawing.Point(248, 64);
			this.marginRight.Maximum = new decimal(new int[] {10000,0,0,0});
			this.marginRight.Name = "marginRight";
			this.marginRight.Size = new System.Drawing.Size(64, 20);
			this.marginRight.TabIndex = 12;
			this.marginRight.ValueChanged += new System.EventHandler(this.marginRight_ValueChanged);
			this.marginRight.Leave += new System.EventHandler(this.marginRight_Leave);
			// 
			// label9
			// 
			this.label9.Location = new System.Drawing.Point(168, 64);
			this.label9.Name = "label9";
			this.label9.Size = new System.Drawing.Size(72, 16);
			this.label9.TabIndex = 1;
			this.label9.Text = "Ma&rgin Right:";
			this.label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// marginLeft
			// 
			this.marginLeft.Location = new System.Drawing.Point(248, 40);
			this.marginLeft.Maximum = new decimal(new int[] {10000,0,0,0});
			this.marginLeft.Name = "marginLeft";
			this.marginLeft.Size = new System.Drawing.Size(64, 20);
			this.marginLeft.TabIndex = 10;
			this.marginLeft.ValueChanged += new System.EventHandler(this.marginLeft_ValueChanged);
			this.marginLeft.Leave += new System.EventHandler(this.marginLeft_Leave);
			// 
			// label8
			// 
			this.label8.Location = new System.Drawing.Point(176, 40);
			this.label8.Name = "label8";
			this.label8.Size = new System.Drawing.Size(64, 16);
			this.label8.TabIndex = 9;
			this.label8.Text = "&Margin Left:";
			this.label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// heightEdit
			// 
			this.heightEdit.Location = new System.Drawing.Point(88, 112);
			this.heightEdit.Maximum = new decimal(new int[] {10000,0,0,0});
			this.heightEdit.Name = "heightEdit";
			this.heightEdit.Size = new System.Drawing.Size(64, 20);
			this.heightEdit.TabIndex = 8;
			this.heightEdit.ValueChanged += new System.EventHandler(this.heightEdit_ValueChanged);
			this.heightEdit.Leave += new System.EventHandler(this.heightEdit_Leave);
			// 
			// label5
			// 
			this.label5.Location = new System.Drawing.Point(40, 112);
			this.label5.Name = "label5";
			this.label5.Size = new System.Drawing.Size(40, 16);
			this.label5.TabIndex = 7;
			this.label5.Text = "&Height:";
			this.label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// widthEdit
			// 
			this.widthEdit.Location = new System.Drawing.Point(88, 88);
			this.widthEdit.Maximum = new decimal(new int[] {10000,0,0,0});
			this.widthEdit.Name = "widthEdit";
			this.widthEdit.Size = new System.Drawing.Size(64, 20);
			this.widthEdit.TabIndex = 6;
			this.widthEdit.ValueChanged += new System.EventHandler(this.widthEdit_ValueChanged);
			this.widthEdit.Leave += new System.EventHandler(this.widthEdit_Leave);
			// 
			// label4
			// 
			this.label4.Location = new System.Drawing.Point(40, 88);
			this.label4.Name = "label4";
			this.label4.Size = new System.Drawing.Size(40, 16);
			this.label4.TabIndex = 5;
			this.label4.Text = "&Width:";
			this.label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// yLocationEdit
			// 
			this.yLocationEdit.Location = new System.Drawing.Point(88, 64);
			this.yLocationEdit.Maximum = new decimal(new int[] {10000,0,0,0});
			this.yLocationEdit.Minimum = new decimal(new int[] {10000,0,0,-2147483648});
			this.yLocationEdit.Name = "yLocationEdit";
			this.yLocationEdit.Size = new System.Drawing.Size(64, 20);
			this.yLocationEdit.TabIndex = 4;
			this.yLocationEdit.ValueChanged += new System.EventHandler(this.yLocationEdit_ValueChanged);
			this.yLocationEdit.Leave += new System.EventHandler(this.yLocationEdit_Leave);
			// 
			// label3
			// 
			this.label3.Location = new System.Drawing.Point(16, 64);
			this.label3.Name = "label3";
			this.label3.Size = new System.Drawing.Size(64, 16);
			this.label3.TabIndex = 3;
			this.label3.Text = "&Y Location:";
			this.label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// xLocationEdit
			// 
			this.xLocationEdit.Location = new System.Drawing.Point(88, 40);
			this.xLocationEdit.Maximum = new decimal(new int[] {10000,0,0,0});
			this.xLocationEdit.Minimum = new decimal(new int[] {10000,0,0,-2147483648});
			this.xLocationEdit.Name = "xLocationEdit";
			this.xLocationEdit.Size = new System.Drawing.Size(64, 20);
			this.xLocationEdit.TabIndex = 2;
			this.xLocationEdit.ValueChanged += new System.EventHandler(this.xLocationEdit_ValueChanged);
			this.xLocationEdit.Leave += new System.EventHandler(this.xLocationEdit_Leave);
			// 
			// label2
			// 
			this.label2.Location = new System.Drawing.Point(16, 40);
			this.label2.Name = "label2";
			this.label2.Size = new System.Drawing.Size(64, 16);
			this.label2.TabIndex = 1;
			this.label2.Text = "&X Location:";
			this.label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tabControl1
			// 
			this.tabControl1.Controls.AddRange(new System.Windows.Forms.Control[] {
									this.tabPageXAxis,
									this.tabPageYAxis,
									this.tabPage3DXAxis,
									this.tabPage3DYAxis,
									this.tabPage3DZAxis,
									this.tabPageAngularAxis,
									this.tabPageRadialAxis,
									this.tabPageXPrimeAxis,
									this.tabPageYPrimeAxis});
			this.tabControl1.Location = new System.Drawing.Point(24, 160);
			this.tabControl1.Name = "tabControl1";
			this.tabControl1.SelectedIndex = 0;
			this.tabControl1.Size = new System.Drawing.Size(448, 248);
			this.tabControl1.TabIndex = 35;
			// 
			// tabPageXAxis
			// 
			this.tabPageXAxis.Controls.AddRange(new System.Windows.Forms.Control[] {
									this.label1,
									this.minorTicksX,
									this.label18,
									this.tickCountX,
									this.label19,
									this.tickIntervalX,
									this.label20,
									this.tickModeX,
									this.label21,
									this.userMaxX,
									this.userMinX,
									this.label22,
									this.label23,
									this.scaleX,
									this.label24,
									this.groupBox4,
									this.groupBox5});
			this.tabPageXAxis.Location = new System.Drawing.Point(4, 22);
			this.tabPageXAxis.Name = "tabPageXAxis";
			this.tabPageXAxis.Size = new System.Drawing.Size(440, 222);
			this.tabPageXAxis.TabIndex = 0;
			this.tabPageXAxis.Text = "X";
			// 
			// label1
			// 
			this.label1.Location = new System.Drawing.Point(24, 184);
			this.label1.Name = "label1";
			this.label1.Size = new System.Drawing.Size(392, 32);
			this.label1.TabIndex = 34;
			this.label1.Text = "Note that Tick Count takes precedence if both Tick Count and Tick Interval are sp" +
				"ecified.";
			// 
			// minorTicksX
			// 
			this.minorTicksX.Location = new System.Drawing.Point(104, 136);
			this.minorTicksX.Maximum = new decimal(new int[] {200,0,0,0});
			this.minorTicksX.Name = "minorTicksX";
			this.minorTicksX.Size = new System.Drawing.Size(64, 20);
			this.minorTicksX.TabIndex = 25;
			this.minorTicksX.ValueChanged += new System.EventHandler(this.minorTicksX_ValueChanged);
			this.minorTicksX.Leave += new System.EventHandler(this.minorTicksX_Leave);
			// 
			// label18
			// 
			this.label18.Location = new System.Drawing.Point(32, 136);
			this.label18.Name = "label18";
			this.label18.Size = new System.Drawing.Size(72, 16);
			this.label18.TabIndex = 24;
			this.label18.Text = "Mi&nor Ticks:";
			this.label18.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickCountX
			// 
			this.tickCountX.Location = new System.Drawing.Point(104, 104);
			this.tickCountX.Maximum = new decimal(new int[] {500,0,0,0});
			this.tickCountX.Name = "tickCountX";
			this.tickCountX.Size = new System.Drawing.Size(64, 20);
			this.tickCountX.TabIndex = 23;
			this.tickCountX.ValueChanged += new System.EventHandler(this.tickCountX_ValueChanged);
			this.tickCountX.Leave += new System.EventHandler(this.tickCountX_Leave);
			// 
			// label19
			// 
			this.label19.Location = new System.Drawing.Point(32, 104);
			this.label19.Name = "label19";
			this.label19.Size = new System.Drawing.Size(72, 16);
			this.label19.TabIndex = 22;
			this.label19.Text = "Tic&k Count:";
			this.label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickIntervalX
			// 
			this.tickIntervalX.DecimalPlaces = 4;
			this.tickIntervalX.Location = new System.Drawing.Point(104, 72);
			this.tickIntervalX.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.tickIntervalX.Name = "tickIntervalX";
			this.tickIntervalX.Size = new System.Drawing.Size(104, 20);
			this.tickIntervalX.TabIndex = 21;
			this.tickIntervalX.ValueChanged += new System.EventHandler(this.tickIntervalX_ValueChanged);
			this.tickIntervalX.Leave += new System.EventHandler(this.tickIntervalX_Leave);
			// 
			// label20
			// 
			this.label20.Location = new System.Drawing.Point(32, 72);
			this.label20.Name = "label20";
			this.label20.Size = new System.Drawing.Size(72, 16);
			this.label20.TabIndex = 20;
			this.label20.Text = "Ti&ck Interval:";
			this.label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickModeX
			// 
			this.tickModeX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.tickModeX.Location = new System.Drawing.Point(104, 40);
			this.tickModeX.Name = "tickModeX";
			this.tickModeX.Size = new System.Drawing.Size(104, 21);
			this.tickModeX.TabIndex = 19;
			this.tickModeX.SelectedIndexChanged += new System.EventHandler(this.tickModeX_SelectedIndexChanged);
			// 
			// label21
			// 
			this.label21.Location = new System.Drawing.Point(40, 40);
			this.label21.Name = "label21";
			this.label21.Size = new System.Drawing.Size(64, 16);
			this.label21.TabIndex = 18;
			this.label21.Text = "&Tick Mode:";
			this.label21.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// userMaxX
			// 
			this.userMaxX.DecimalPlaces = 4;
			this.userMaxX.Location = new System.Drawing.Point(304, 96);
			this.userMaxX.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.userMaxX.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.userMaxX.Name = "userMaxX";
			this.userMaxX.Size = new System.Drawing.Size(104, 20);
			this.userMaxX.TabIndex = 31;
			this.userMaxX.ValueChanged += new System.EventHandler(this.userMaxX_ValueChanged);
			this.userMaxX.Leave += new System.EventHandler(this.userMaxX_Leave);
			// 
			// userMinX
			// 
			this.userMinX.DecimalPlaces = 4;
			this.userMinX.Location = new System.Drawing.Point(304, 72);
			this.userMinX.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.userMinX.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.userMinX.Name = "userMinX";
			this.userMinX.Size = new System.Drawing.Size(104, 20);
			this.userMinX.TabIndex = 29;
			this.userMinX.ValueChanged += new System.EventHandler(this.userMinX_ValueChanged);
			this.userMinX.Leave += new System.EventHandler(this.userMinX_Leave);
			// 
			// label22
			// 
			this.label22.Location = new System.Drawing.Point(248, 72);
			this.label22.Name = "label22";
			this.label22.Size = new System.Drawing.Size(56, 16);
			this.label22.TabIndex = 28;
			this.label22.Text = "&User Min:";
			this.label22.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// label23
			// 
			this.label23.Location = new System.Drawing.Point(248, 96);
			this.label23.Name = "label23";
			this.label23.Size = new System.Drawing.Size(56, 16);
			this.label23.TabIndex = 30;
			this.label23.Text = "Us&er Max:";
			this.label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// scaleX
			// 
			this.scaleX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.scaleX.Location = new System.Drawing.Point(304, 40);
			this.scaleX.Name = "scaleX";
			this.scaleX.Size = new System.Drawing.Size(104, 21);
			this.scaleX.TabIndex = 27;
			this.scaleX.SelectedIndexChanged += new System.EventHandler(this.scaleX_SelectedIndexChanged);
			// 
			// label24
			// 
			this.label24.Location = new System.Drawing.Point(264, 40);
			this.label24.Name = "label24";
			this.label24.Size = new System.Drawing.Size(40, 16);
			this.label24.TabIndex = 26;
			this.label24.Text = "&Scale:";
			this.label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// groupBox4
			// 
			this.groupBox4.Location = new System.Drawing.Point(240, 16);
			this.groupBox4.Name = "groupBox4";
			this.groupBox4.Size = new System.Drawing.Size(176, 112);
			this.groupBox4.TabIndex = 32;
			this.groupBox4.TabStop = false;
			this.groupBox4.Text = "Scale Settings";
			// 
			// groupBox5
			// 
			this.groupBox5.Location = new System.Drawing.Point(24, 16);
			this.groupBox5.Name = "groupBox5";
			this.groupBox5.Size = new System.Drawing.Size(192, 152);
			this.groupBox5.TabIndex = 33;
			this.groupBox5.TabStop = false;
			this.groupBox5.Text = "Tick Settings";
			// 
			// tabPageYAxis
			// 
			this.tabPageYAxis.Controls.AddRange(new System.Windows.Forms.Control[] {
									this.label17,
									this.minorTicksY,
									this.label16,
									this.tickCountY,
									this.label15,
									this.tickIntervalY,
									this.label14,
									this.tickModeY,
									this.label13,
									this.userMaxY,
									this.userMinY,
									this.label12,
									this.label7,
									this.scaleY,
									this.label6,
									this.groupBox1,
									this.groupBox2});
			this.tabPageYAxis.Location = new System.Drawing.Point(4, 22);
			this.tabPageYAxis.Name = "tabPageYAxis";
			this.tabPageYAxis.Size = new System.Drawing.Size(440, 222);
			this.tabPageYAxis.TabIndex = 1;
			this.tabPageYAxis.Text = "Y";
			// 
			// label17
			// 
			this.label17.Location = new System.Drawing.Point(24, 184);
			this.label17.Name = "label17";
			this.label17.Size = new System.Drawing.Size(392, 32);
			this.label17.TabIndex = 17;
			this.label17.Text = "Note that Tick Count takes precedence if both Tick Count and Tick Interval are sp" +
				"ecified.";
			// 
			// minorTicksY
			// 
			this.minorTicksY.Location = new System.Drawing.Point(104, 136);
			this.minorTicksY.Maximum = new decimal(new int[] {200,0,0,0});
			this.minorTicksY.Name = "minorTicksY";
			this.minorTicksY.Size = new System.Drawing.Size(64, 20);
			this.minorTicksY.TabIndex = 8;
			this.minorTicksY.ValueChanged += new System.EventHandler(this.minorTicksY_ValueChanged);
			this.minorTicksY.Leave += new System.EventHandler(this.minorTicksY_Leave);
			// 
			// label16
			// 
			this.label16.Location = new System.Drawing.Point(32, 136);
			this.label16.Name = "label16";
			this.label16.Size = new System.Drawing.Size(72, 16);
			this.label16.TabIndex = 7;
			this.label16.Text = "Mi&nor Ticks:";
			this.label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickCountY
			// 
			this.tickCountY.Location = new System.Drawing.Point(104, 104);
			this.tickCountY.Maximum = new decimal(new int[] {500,0,0,0});
			this.tickCountY.Name = "tickCountY";
			this.tickCountY.Size = new System.Drawing.Size(64, 20);
			this.tickCountY.TabIndex = 6;
			this.tickCountY.ValueChanged += new System.EventHandler(this.tickCountY_ValueChanged);
			this.tickCountY.Leave += new System.EventHandler(this.tickCountY_Leave);
			// 
			// label15
			// 
			this.label15.Location = new System.Drawing.Point(32, 104);
			this.label15.Name = "label15";
			this.label15.Size = new System.Drawing.Size(72, 16);
			this.label15.TabIndex = 5;
			this.label15.Text = "Tic&k Count:";
			this.label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickIntervalY
			// 
			this.tickIntervalY.DecimalPlaces = 4;
			this.tickIntervalY.Location = new System.Drawing.Point(104, 72);
			this.tickIntervalY.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.tickIntervalY.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.tickIntervalY.Name = "tickIntervalY";
			this.tickIntervalY.Size = new System.Drawing.Size(104, 20);
			this.tickIntervalY.TabIndex = 4;
			this.tickIntervalY.ValueChanged += new System.EventHandler(this.tickIntervalY_ValueChanged);
			this.tickIntervalY.Leave += new System.EventHandler(this.tickIntervalY_Leave);
			// 
			// label14
			// 
			this.label14.Location = new System.Drawing.Point(32, 72);
			this.label14.Name = "label14";
			this.label14.Size = new System.Drawing.Size(72, 16);
			this.label14.TabIndex = 3;
			this.label14.Text = "Ti&ck Interval:";
			this.label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickModeY
			// 
			this.tickModeY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.tickModeY.Location = new System.Drawing.Point(104, 40);
			this.tickModeY.Name = "tickModeY";
			this.tickModeY.Size = new System.Drawing.Size(104, 21);
			this.tickModeY.TabIndex = 2;
			this.tickModeY.SelectedIndexChanged += new System.EventHandler(this.tickModeY_SelectedIndexChanged);
			// 
			// label13
			// 
			this.label13.Location = new System.Drawing.Point(40, 40);
			this.label13.Name = "label13";
			this.label13.Size = new System.Drawing.Size(64, 16);
			this.label13.TabIndex = 1;
			this.label13.Text = "&Tick Mode:";
			this.label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// userMaxY
			// 
			this.userMaxY.DecimalPlaces = 4;
			this.userMaxY.Location = new System.Drawing.Point(304, 96);
			this.userMaxY.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.userMaxY.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.userMaxY.Name = "userMaxY";
			this.userMaxY.Size = new System.Drawing.Size(104, 20);
			this.userMaxY.TabIndex = 14;
			this.userMaxY.ValueChanged += new System.EventHandler(this.userMaxY_ValueChanged);
			this.userMaxY.Leave += new System.EventHandler(this.userMaxY_Leave);
			// 
			// userMinY
			// 
			this.userMinY.DecimalPlaces = 4;
			this.userMinY.Location = new System.Drawing.Point(304, 72);
			this.userMinY.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.userMinY.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.userMinY.Name = "userMinY";
			this.userMinY.Size = new System.Drawing.Size(104, 20);
			this.userMinY.TabIndex = 12;
			this.userMinY.ValueChanged += new System.EventHandler(this.userMinY_ValueChanged);
			this.userMinY.Leave += new System.EventHandler(this.userMinY_Leave);
			// 
			// label12
			// 
			this.label12.Location = new System.Drawing.Point(248, 72);
			this.label12.Name = "label12";
			this.label12.Size = new System.Drawing.Size(56, 16);
			this.label12.TabIndex = 11;
			this.label12.Text = "&User Min:";
			this.label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// label7
			// 
			this.label7.Location = new System.Drawing.Point(248, 96);
			this.label7.Name = "label7";
			this.label7.Size = new System.Drawing.Size(56, 16);
			this.label7.TabIndex = 13;
			this.label7.Text = "Us&er Max:";
			this.label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// scaleY
			// 
			this.scaleY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.scaleY.Location = new System.Drawing.Point(304, 40);
			this.scaleY.Name = "scaleY";
			this.scaleY.Size = new System.Drawing.Size(104, 21);
			this.scaleY.TabIndex = 10;
			this.scaleY.SelectedIndexChanged += new System.EventHandler(this.scaleY_SelectedIndexChanged);
			// 
			// label6
			// 
			this.label6.Location = new System.Drawing.Point(264, 40);
			this.label6.Name = "label6";
			this.label6.Size = new System.Drawing.Size(40, 16);
			this.label6.TabIndex = 9;
			this.label6.Text = "&Scale:";
			this.label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// groupBox1
			// 
			this.groupBox1.Location = new System.Drawing.Point(240, 16);
			this.groupBox1.Name = "groupBox1";
			this.groupBox1.Size = new System.Drawing.Size(176, 112);
			this.groupBox1.TabIndex = 15;
			this.groupBox1.TabStop = false;
			this.groupBox1.Text = "Scale Settings";
			// 
			// groupBox2
			// 
			this.groupBox2.Location = new System.Drawing.Point(24, 16);
			this.groupBox2.Name = "groupBox2";
			this.groupBox2.Size = new System.Drawing.Size(192, 152);
			this.groupBox2.TabIndex = 16;
			this.groupBox2.TabStop = false;
			this.groupBox2.Text = "Tick Settings";
			// 
			// tabPage3DXAxis
			// 
			this.tabPage3DXAxis.Controls.AddRange(new System.Windows.Forms.Control[] {
									this.label41,
									this.minorTicks3DX,
									this.label42,
									this.tickCount3DX,
									this.label43,
									this.tickInterval3DX,
									this.label44,
									this.tickMode3DX,
									this.label45,
									this.userMax3DX,
									this.userMin3DX,
									this.lb2,
									this.label47,
									this.scale3DX,
									this.lb1,
									this.groupBox10,
									this.groupBox11});
			this.tabPage3DXAxis.Location = new System.Drawing.Point(4, 22);
			this.tabPage3DXAxis.Name = "tabPage3DXAxis";
			this.tabPage3DXAxis.Size = new System.Drawing.Size(440, 222);
			this.tabPage3DXAxis.TabIndex = 4;
			this.tabPage3DXAxis.Text = "X 3D";
			// 
			// label41
			// 
			this.label41.Location = new System.Drawing.Point(24, 184);
			this.label41.Name = "label41";
			this.label41.Size = new System.Drawing.Size(392, 32);
			this.label41.TabIndex = 85;
			this.label41.Text = "Note that Tick Count takes precedence if both Tick Count and Tick Interval are sp" +
				"ecified.";
			// 
			// minorTicks3DX
			// 
			this.minorTicks3DX.Location = new System.Drawing.Point(104, 136);
			this.minorTicks3DX.Maximum = new decimal(new int[] {200,0,0,0});
			this.minorTicks3DX.Name = "minorTicks3DX";
			this.minorTicks3DX.Size = new System.Drawing.Size(64, 20);
			this.minorTicks3DX.TabIndex = 76;
			this.minorTicks3DX.ValueChanged += new System.EventHandler(this.minorTicks3DX_ValueChanged);
			this.minorTicks3DX.Leave += new System.EventHandler(this.minorTicks3DX_Leave);
			// 
			// label42
			// 
			this.label42.Location = new System.Drawing.Point(32, 136);
			this.label42.Name = "label42";
			this.label42.Size = new System.Drawing.Size(72, 16);
			this.label42.TabIndex = 75;
			this.label42.Text = "Mi&nor Ticks:";
			this.label42.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickCount3DX
			// 
			this.tickCount3DX.Location = new System.Drawing.Point(104, 104);
			this.tickCount3DX.Maximum = new decimal(new int[] {500,0,0,0});
			this.tickCount3DX.Name = "tickCount3DX";
			this.tickCount3DX.Size = new System.Drawing.Size(64, 20);
			this.tickCount3DX.TabIndex = 74;
			this.tickCount3DX.ValueChanged += new System.EventHandler(this.tickCount3DX_ValueChanged);
			this.tickCount3DX.Leave += new System.EventHandler(this.tickCount3DX_Leave);
			// 
			// label43
			// 
			this.label43.Location = new System.Drawing.Point(32, 104);
			this.label43.Name = "label43";
			this.label43.Size = new System.Drawing.Size(72, 16);
			this.label43.TabIndex = 73;
			this.label43.Text = "Tic&k Count:";
			this.label43.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickInterval3DX
			// 
			this.tickInterval3DX.DecimalPlaces = 4;
			this.tickInterval3DX.Location = new System.Drawing.Point(104, 72);
			this.tickInterval3DX.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.tickInterval3DX.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.tickInterval3DX.Name = "tickInterval3DX";
			this.tickInterval3DX.Size = new System.Drawing.Size(104, 20);
			this.tickInterval3DX.TabIndex = 72;
			this.tickInterval3DX.ValueChanged += new System.EventHandler(this.tickInterval3DX_ValueChanged);
			this.tickInterval3DX.Leave += new System.EventHandler(this.tickInterval3DX_Leave);
			// 
			// label44
			// 
			this.label44.Location = new System.Drawing.Point(32, 72);
			this.label44.Name = "label44";
			this.label44.Size = new System.Drawing.Size(72, 16);
			this.label44.TabIndex = 71;
			this.label44.Text = "Ti&ck Interval:";
			this.label44.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickMode3DX
			// 
			this.tickMode3DX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.tickMode3DX.Location = new System.Drawing.Point(104, 40);
			this.tickMode3DX.Name = "tickMode3DX";
			this.tickMode3DX.Size = new System.Drawing.Size(104, 21);
			this.tickMode3DX.TabIndex = 70;
			this.tickMode3DX.SelectedIndexChanged += new System.EventHandler(this.tickMode3DX_SelectedIndexChanged);
			// 
			// label45
			// 
			this.label45.Location = new System.Drawing.Point(40, 40);
			this.label45.Name = "label45";
			this.label45.Size = new System.Drawing.Size(64, 16);
			this.label45.TabIndex = 69;
			this.label45.Text = "&Tick Mode:";
			this.label45.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// userMax3DX
			// 
			this.userMax3DX.DecimalPlaces = 4;
			this.userMax3DX.Location = new System.Drawing.Point(304, 96);
			this.userMax3DX.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.userMax3DX.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.userMax3DX.Name = "userMax3DX";
			this.userMax3DX.Size = new System.Drawing.Size(104, 20);
			this.userMax3DX.TabIndex = 82;
			this.userMax3DX.ValueChanged += new System.EventHandler(this.userMax3DX_ValueChanged);
			this.userMax3DX.Leave += new System.EventHandler(this.userMax3DX_Leave);
			// 
			// userMin3DX
			// 
			this.userMin3DX.DecimalPlaces = 4;
			this.userMin3DX.Location = new System.Drawing.Point(304, 72);
			this.userMin3DX.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.userMin3DX.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.userMin3DX.Name = "userMin3DX";
			this.userMin3DX.Size = new System.Drawing.Size(104, 20);
			this.userMin3DX.TabIndex = 80;
			this.userMin3DX.ValueChanged += new System.EventHandler(this.userMin3DX_ValueChanged);
			this.userMin3DX.Leave += new System.EventHandler(this.userMin3DX_Leave);
			// 
			// lb2
			// 
			this.lb2.Location = new System.Drawing.Point(248, 72);
			this.lb2.Name = "lb2";
			this.lb2.Size = new System.Drawing.Size(56, 16);
			this.lb2.TabIndex = 79;
			this.lb2.Text = "&User Min:";
			this.lb2.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// label47
			// 
			this.label47.Location = new System.Drawing.Point(248, 96);
			this.label47.Name = "label47";
			this.label47.Size = new System.Drawing.Size(56, 16);
			this.label47.TabIndex = 81;
			this.label47.Text = "Us&er Max:";
			this.label47.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// scale3DX
			// 
			this.scale3DX.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.scale3DX.Location = new System.Drawing.Point(304, 40);
			this.scale3DX.Name = "scale3DX";
			this.scale3DX.Size = new System.Drawing.Size(104, 21);
			this.scale3DX.TabIndex = 78;
			this.scale3DX.SelectedIndexChanged += new System.EventHandler(this.scale3DX_SelectedIndexChanged);
			// 
			// lb1
			// 
			this.lb1.Location = new System.Drawing.Point(264, 40);
			this.lb1.Name = "lb1";
			this.lb1.Size = new System.Drawing.Size(40, 16);
			this.lb1.TabIndex = 77;
			this.lb1.Text = "&Scale:";
			this.lb1.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// groupBox10
			// 
			this.groupBox10.Location = new System.Drawing.Point(240, 16);
			this.groupBox10.Name = "groupBox10";
			this.groupBox10.Size = new System.Drawing.Size(176, 112);
			this.groupBox10.TabIndex = 83;
			this.groupBox10.TabStop = false;
			this.groupBox10.Text = "Scale Settings";
			// 
			// groupBox11
			// 
			this.groupBox11.Location = new System.Drawing.Point(24, 16);
			this.groupBox11.Name = "groupBox11";
			this.groupBox11.Size = new System.Drawing.Size(192, 152);
			this.groupBox11.TabIndex = 84;
			this.groupBox11.TabStop = false;
			this.groupBox11.Text = "Tick Settings";
			// 
			// tabPage3DYAxis
			// 
			this.tabPage3DYAxis.Controls.AddRange(new System.Windows.Forms.Control[] {
									this.label46,
									this.minorTicks3DY,
									this.label48,
									this.tickCount3DY,
									this.label49,
									this.tickInterval3DY,
									this.label50,
									this.tickMode3DY,
									this.label51,
									this.userMax3DY,
									this.userMin3DY,
									this.label52,
									this.label53,
									this.scale3DY,
									this.label54,
									this.groupBox12,
									this.groupBox13});
			this.tabPage3DYAxis.Location = new System.Drawing.Point(4, 22);
			this.tabPage3DYAxis.Name = "tabPage3DYAxis";
			this.tabPage3DYAxis.Size = new System.Drawing.Size(440, 222);
			this.tabPage3DYAxis.TabIndex = 5;
			this.tabPage3DYAxis.Text = "Y 3D";
			// 
			// label46
			// 
			this.label46.Location = new System.Drawing.Point(24, 184);
			this.label46.Name = "label46";
			this.label46.Size = new System.Drawing.Size(392, 32);
			this.label46.TabIndex = 51;
			this.label46.Text = "Note that Tick Count takes precedence if both Tick Count and Tick Interval are sp" +
				"ecified.";
			// 
			// minorTicks3DY
			// 
			this.minorTicks3DY.Location = new System.Drawing.Point(104, 136);
			this.minorTicks3DY.Maximum = new decimal(new int[] {200,0,0,0});
			this.minorTicks3DY.Name = "minorTicks3DY";
			this.minorTicks3DY.Size = new System.Drawing.Size(64, 20);
			this.minorTicks3DY.TabIndex = 42;
			this.minorTicks3DY.ValueChanged += new System.EventHandler(this.minorTicks3DY_ValueChanged);
			this.minorTicks3DY.Leave += new System.EventHandler(this.minorTicks3DY_Leave);
			// 
			// label48
			// 
			this.label48.Location = new System.Drawing.Point(32, 136);
			this.label48.Name = "label48";
			this.label48.Size = new System.Drawing.Size(72, 16);
			this.label48.TabIndex = 41;
			this.label48.Text = "Mi&nor Ticks:";
			this.label48.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickCount3DY
			// 
			this.tickCount3DY.Location = new System.Drawing.Point(104, 104);
			this.tickCount3DY.Maximum = new decimal(new int[] {500,0,0,0});
			this.tickCount3DY.Name = "tickCount3DY";
			this.tickCount3DY.Size = new System.Drawing.Size(64, 20);
			this.tickCount3DY.TabIndex = 40;
			this.tickCount3DY.ValueChanged += new System.EventHandler(this.tickCount3DY_ValueChanged);
			this.tickCount3DY.Leave += new System.EventHandler(this.tickCount3DY_Leave);
			// 
			// label49
			// 
			this.label49.Location = new System.Drawing.Point(32, 104);
			this.label49.Name = "label49";
			this.label49.Size = new System.Drawing.Size(72, 16);
			this.label49.TabIndex = 39;
			this.label49.Text = "Tic&k Count:";
			this.label49.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickInterval3DY
			// 
			this.tickInterval3DY.DecimalPlaces = 4;
			this.tickInterval3DY.Location = new System.Drawing.Point(104, 72);
			this.tickInterval3DY.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.tickInterval3DY.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.tickInterval3DY.Name = "tickInterval3DY";
			this.tickInterval3DY.Size = new System.Drawing.Size(104, 20);
			this.tickInterval3DY.TabIndex = 38;
			this.tickInterval3DY.ValueChanged += new System.EventHandler(this.tickInterval3DY_ValueChanged);
			this.tickInterval3DY.Leave += new System.EventHandler(this.tickInterval3DY_Leave);
			// 
			// label50
			// 
			this.label50.Location = new System.Drawing.Point(32, 72);
			this.label50.Name = "label50";
			this.label50.Size = new System.Drawing.Size(72, 16);
			this.label50.TabIndex = 37;
			this.label50.Text = "Ti&ck Interval:";
			this.label50.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickMode3DY
			// 
			this.tickMode3DY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.tickMode3DY.Location = new System.Drawing.Point(104, 40);
			this.tickMode3DY.Name = "tickMode3DY";
			this.tickMode3DY.Size = new System.Drawing.Size(104, 21);
			this.tickMode3DY.TabIndex = 36;
			this.tickMode3DY.SelectedIndexChanged += new System.EventHandler(this.tickMode3DY_SelectedIndexChanged);
			// 
			// label51
			// 
			this.label51.Location = new System.Drawing.Point(40, 40);
			this.label51.Name = "label51";
			this.label51.Size = new System.Drawing.Size(64, 16);
			this.label51.TabIndex = 35;
			this.label51.Text = "&Tick Mode:";
			this.label51.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// userMax3DY
			// 
			this.userMax3DY.DecimalPlaces = 4;
			this.userMax3DY.Location = new System.Drawing.Point(304, 96);
			this.userMax3DY.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.userMax3DY.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.userMax3DY.Name = "userMax3DY";
			this.userMax3DY.Size = new System.Drawing.Size(104, 20);
			this.userMax3DY.TabIndex = 48;
			this.userMax3DY.ValueChanged += new System.EventHandler(this.userMax3DY_ValueChanged);
			this.userMax3DY.Leave += new System.EventHandler(this.userMax3DY_Leave);
			// 
			// userMin3DY
			// 
			this.userMin3DY.DecimalPlaces = 4;
			this.userMin3DY.Location = new System.Drawing.Point(304, 72);
			this.userMin3DY.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.userMin3DY.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.userMin3DY.Name = "userMin3DY";
			this.userMin3DY.Size = new System.Drawing.Size(104, 20);
			this.userMin3DY.TabIndex = 46;
			this.userMin3DY.ValueChanged += new System.EventHandler(this.userMin3DY_ValueChanged);
			this.userMin3DY.Leave += new System.EventHandler(this.userMin3DY_Leave);
			// 
			// label52
			// 
			this.label52.Location = new System.Drawing.Point(248, 72);
			this.label52.Name = "label52";
			this.label52.Size = new System.Drawing.Size(56, 16);
			this.label52.TabIndex = 45;
			this.label52.Text = "&User Min:";
			this.label52.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// label53
			// 
			this.label53.Location = new System.Drawing.Point(248, 96);
			this.label53.Name = "label53";
			this.label53.Size = new System.Drawing.Size(56, 16);
			this.label53.TabIndex = 47;
			this.label53.Text = "Us&er Max:";
			this.label53.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// scale3DY
			// 
			this.scale3DY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.scale3DY.Location = new System.Drawing.Point(304, 40);
			this.scale3DY.Name = "scale3DY";
			this.scale3DY.Size = new System.Drawing.Size(104, 21);
			this.scale3DY.TabIndex = 44;
			this.scale3DY.SelectedIndexChanged += new System.EventHandler(this.scale3DY_SelectedIndexChanged);
			// 
			// label54
			// 
			this.label54.Location = new System.Drawing.Point(264, 40);
			this.label54.Name = "label54";
			this.label54.Size = new System.Drawing.Size(40, 16);
			this.label54.TabIndex = 43;
			this.label54.Text = "&Scale:";
			this.label54.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// groupBox12
			// 
			this.groupBox12.Location = new System.Drawing.Point(240, 16);
			this.groupBox12.Name = "groupBox12";
			this.groupBox12.Size = new System.Drawing.Size(176, 112);
			this.groupBox12.TabIndex = 49;
			this.groupBox12.TabStop = false;
			this.groupBox12.Text = "Scale Settings";
			// 
			// groupBox13
			// 
			this.groupBox13.Location = new System.Drawing.Point(24, 16);
			this.groupBox13.Name = "groupBox13";
			this.groupBox13.Size = new System.Drawing.Size(192, 152);
			this.groupBox13.TabIndex = 50;
			this.groupBox13.TabStop = false;
			this.groupBox13.Text = "Tick Settings";
			// 
			// tabPage3DZAxis
			// 
			this.tabPage3DZAxis.Controls.AddRange(new System.Windows.Forms.Control[] {
									this.label55,
									this.minorTicks3DZ,
									this.label56,
									this.tickCount3DZ,
									this.label57,
									this.tickInterval3DZ,
									this.label58,
									this.tickMode3DZ,
									this.label59,
									this.userMax3DZ,
									this.userMin3DZ,
									this.label60,
									this.label61,
									this.scale3DZ,
									this.label62,
									this.groupBox14,
									this.groupBox15});
			this.tabPage3DZAxis.Location = new System.Drawing.Point(4, 22);
			this.tabPage3DZAxis.Name = "tabPage3DZAxis";
			this.tabPage3DZAxis.Size = new System.Drawing.Size(440, 222);
			this.tabPage3DZAxis.TabIndex = 6;
			this.tabPage3DZAxis.Text = "Z 3D";
			// 
			// label55
			// 
			this.label55.Location = new System.Drawing.Point(24, 184);
			this.label55.Name = "label55";
			this.label55.Size = new System.Drawing.Size(392, 32);
			this.label55.TabIndex = 68;
			this.label55.Text = "Note that Tick Count takes precedence if both Tick Count and Tick Interval are sp" +
				"ecified.";
			// 
			// minorTicks3DZ
			// 
			this.minorTicks3DZ.Location = new System.Drawing.Point(104, 136);
			this.minorTicks3DZ.Maximum = new decimal(new int[] {200,0,0,0});
			this.minorTicks3DZ.Name = "minorTicks3DZ";
			this.minorTicks3DZ.Size = new System.Drawing.Size(64, 20);
			this.minorTicks3DZ.TabIndex = 59;
			this.minorTicks3DZ.ValueChanged += new System.EventHandler(this.minorTicks3DZ_ValueChanged);
			this.minorTicks3DZ.Leave += new System.EventHandler(this.minorTicks3DZ_Leave);
			// 
			// label56
			// 
			this.label56.Location = new System.Drawing.Point(32, 136);
			this.label56.Name = "label56";
			this.label56.Size = new System.Drawing.Size(72, 16);
			this.label56.TabIndex = 58;
			this.label56.Text = "Mi&nor Ticks:";
			this.label56.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickCount3DZ
			// 
			this.tickCount3DZ.Location = new System.Drawing.Point(104, 104);
			this.tickCount3DZ.Maximum = new decimal(new int[] {500,0,0,0});
			this.tickCount3DZ.Name = "tickCount3DZ";
			this.tickCount3DZ.Size = new System.Drawing.Size(64, 20);
			this.tickCount3DZ.TabIndex = 57;
			this.tickCount3DZ.ValueChanged += new System.EventHandler(this.tickCount3DZ_ValueChanged);
			this.tickCount3DZ.Leave += new System.EventHandler(this.tickCount3DZ_Leave);
			// 
			// label57
			// 
			this.label57.Location = new System.Drawing.Point(32, 104);
			this.label57.Name = "label57";
			this.label57.Size = new System.Drawing.Size(72, 16);
			this.label57.TabIndex = 56;
			this.label57.Text = "Tic&k Count:";
			this.label57.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickInterval3DZ
			// 
			this.tickInterval3DZ.DecimalPlaces = 4;
			this.tickInterval3DZ.Location = new System.Drawing.Point(104, 72);
			this.tickInterval3DZ.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.tickInterval3DZ.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.tickInterval3DZ.Name = "tickInterval3DZ";
			this.tickInterval3DZ.Size = new System.Drawing.Size(104, 20);
			this.tickInterval3DZ.TabIndex = 55;
			this.tickInterval3DZ.ValueChanged += new System.EventHandler(this.tickInterval3DZ_ValueChanged);
			this.tickInterval3DZ.Leave += new System.EventHandler(this.tickInterval3DZ_Leave);
			// 
			// label58
			// 
			this.label58.Location = new System.Drawing.Point(32, 72);
			this.label58.Name = "label58";
			this.label58.Size = new System.Drawing.Size(72, 16);
			this.label58.TabIndex = 54;
			this.label58.Text = "Ti&ck Interval:";
			this.label58.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickMode3DZ
			// 
			this.tickMode3DZ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.tickMode3DZ.Location = new System.Drawing.Point(104, 40);
			this.tickMode3DZ.Name = "tickMode3DZ";
			this.tickMode3DZ.Size = new System.Drawing.Size(104, 21);
			this.tickMode3DZ.TabIndex = 53;
			this.tickMode3DZ.SelectedIndexChanged += new System.EventHandler(this.tickMode3DZ_SelectedIndexChanged);
			// 
			// label59
			// 
			this.label59.Location = new System.Drawing.Point(40, 40);
			this.label59.Name = "label59";
			this.label59.Size = new System.Drawing.Size(64, 16);
			this.label59.TabIndex = 52;
			this.label59.Text = "&Tick Mode:";
			this.label59.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// userMax3DZ
			// 
			this.userMax3DZ.DecimalPlaces = 4;
			this.userMax3DZ.Location = new System.Drawing.Point(304, 96);
			this.userMax3DZ.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.userMax3DZ.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.userMax3DZ.Name = "userMax3DZ";
			this.userMax3DZ.Size = new System.Drawing.Size(104, 20);
			this.userMax3DZ.TabIndex = 65;
			this.userMax3DZ.ValueChanged += new System.EventHandler(this.userMax3DZ_ValueChanged);
			this.userMax3DZ.Leave += new System.EventHandler(this.userMax3DZ_Leave);
			// 
			// userMin3DZ
			// 
			this.userMin3DZ.DecimalPlaces = 4;
			this.userMin3DZ.Location = new System.Drawing.Point(304, 72);
			this.userMin3DZ.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.userMin3DZ.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.userMin3DZ.Name = "userMin3DZ";
			this.userMin3DZ.Size = new System.Drawing.Size(104, 20);
			this.userMin3DZ.TabIndex = 63;
			this.userMin3DZ.ValueChanged += new System.EventHandler(this.userMin3DZ_ValueChanged);
			this.userMin3DZ.Leave += new System.EventHandler(this.userMin3DZ_Leave);
			// 
			// label60
			// 
			this.label60.Location = new System.Drawing.Point(248, 72);
			this.label60.Name = "label60";
			this.label60.Size = new System.Drawing.Size(56, 16);
			this.label60.TabIndex = 62;
			this.label60.Text = "&User Min:";
			this.label60.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// label61
			// 
			this.label61.Location = new System.Drawing.Point(248, 96);
			this.label61.Name = "label61";
			this.label61.Size = new System.Drawing.Size(56, 16);
			this.label61.TabIndex = 64;
			this.label61.Text = "Us&er Max:";
			this.label61.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// scale3DZ
			// 
			this.scale3DZ.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.scale3DZ.Location = new System.Drawing.Point(304, 40);
			this.scale3DZ.Name = "scale3DZ";
			this.scale3DZ.Size = new System.Drawing.Size(104, 21);
			this.scale3DZ.TabIndex = 61;
			this.scale3DZ.SelectedIndexChanged += new System.EventHandler(this.scale3DZ_SelectedIndexChanged);
			// 
			// label62
			// 
			this.label62.Location = new System.Drawing.Point(264, 40);
			this.label62.Name = "label62";
			this.label62.Size = new System.Drawing.Size(40, 16);
			this.label62.TabIndex = 60;
			this.label62.Text = "&Scale:";
			this.label62.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// groupBox14
			// 
			this.groupBox14.Location = new System.Drawing.Point(240, 16);
			this.groupBox14.Name = "groupBox14";
			this.groupBox14.Size = new System.Drawing.Size(176, 112);
			this.groupBox14.TabIndex = 66;
			this.groupBox14.TabStop = false;
			this.groupBox14.Text = "Scale Settings";
			// 
			// groupBox15
			// 
			this.groupBox15.Location = new System.Drawing.Point(24, 16);
			this.groupBox15.Name = "groupBox15";
			this.groupBox15.Size = new System.Drawing.Size(192, 152);
			this.groupBox15.TabIndex = 67;
			this.groupBox15.TabStop = false;
			this.groupBox15.Text = "Tick Settings";
			// 
			// tabPageAngularAxis
			// 
			this.tabPageAngularAxis.Controls.AddRange(new System.Windows.Forms.Control[] {
									this.degPerRevAngular,
									this.label77,
									this.axisPosAngular,
									this.label65,
									this.minorTicksAngular,
									this.label71,
									this.tickIntervalAngular,
									this.label72,
									this.tickModeAngular,
									this.label73,
									this.userMaxAngular,
									this.userMinAngular,
									this.label74,
									this.label75,
									this.scaleAngular,
									this.label76,
									this.groupBox18,
									this.groupBox19});
			this.tabPageAngularAxis.Location = new System.Drawing.Point(4, 22);
			this.tabPageAngularAxis.Name = "tabPageAngularAxis";
			this.tabPageAngularAxis.Size = new System.Drawing.Size(440, 222);
			this.tabPageAngularAxis.TabIndex = 7;
			this.tabPageAngularAxis.Text = "Angular";
			// 
			// degPerRevAngular
			// 
			this.degPerRevAngular.DecimalPlaces = 4;
			this.degPerRevAngular.Location = new System.Drawing.Point(304, 128);
			this.degPerRevAngular.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.degPerRevAngular.Minimum = new decimal(new int[] {1,0,0,0});
			this.degPerRevAngular.Name = "degPerRevAngular";
			this.degPerRevAngular.Size = new System.Drawing.Size(104, 20);
			this.degPerRevAngular.TabIndex = 102;
			this.degPerRevAngular.Value = new decimal(new int[] {1,0,0,0});
			this.degPerRevAngular.ValueChanged += new System.EventHandler(this.degPerRevAngular_ValueChanged);
			this.degPerRevAngular.Leave += new System.EventHandler(this.degPerRevAngular_Leave);
			// 
			// label77
			// 
			this.label77.Location = new System.Drawing.Point(248, 128);
			this.label77.Name = "label77";
			this.label77.Size = new System.Drawing.Size(56, 16);
			this.label77.TabIndex = 101;
			this.label77.Text = "Deg/Rev:";
			this.label77.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// axisPosAngular
			// 
			this.axisPosAngular.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.axisPosAngular.Location = new System.Drawing.Point(104, 160);
			this.axisPosAngular.Name = "axisPosAngular";
			this.axisPosAngular.Size = new System.Drawing.Size(104, 21);
			this.axisPosAngular.TabIndex = 92;
			this.axisPosAngular.SelectedIndexChanged += new System.EventHandler(this.axisPosAngular_SelectedIndexChanged);
			// 
			// label65
			// 
			this.label65.Location = new System.Drawing.Point(24, 160);
			this.label65.Name = "label65";
			this.label65.Size = new System.Drawing.Size(80, 16);
			this.label65.TabIndex = 91;
			this.label65.Text = "Start &Position:";
			this.label65.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// minorTicksAngular
			// 
			this.minorTicksAngular.Location = new System.Drawing.Point(104, 104);
			this.minorTicksAngular.Maximum = new decimal(new int[] {200,0,0,0});
			this.minorTicksAngular.Name = "minorTicksAngular";
			this.minorTicksAngular.Size = new System.Drawing.Size(64, 20);
			this.minorTicksAngular.TabIndex = 90;
			this.minorTicksAngular.ValueChanged += new System.EventHandler(this.minorTicksAngular_ValueChanged);
			this.minorTicksAngular.Leave += new System.EventHandler(this.minorTicksAngular_Leave);
			// 
			// label71
			// 
			this.label71.Location = new System.Drawing.Point(32, 104);
			this.label71.Name = "label71";
			this.label71.Size = new System.Drawing.Size(72, 16);
			this.label71.TabIndex = 89;
			this.label71.Text = "Mi&nor Ticks:";
			this.label71.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickIntervalAngular
			// 
			this.tickIntervalAngular.DecimalPlaces = 4;
			this.tickIntervalAngular.Location = new System.Drawing.Point(104, 72);
			this.tickIntervalAngular.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.tickIntervalAngular.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.tickIntervalAngular.Name = "tickIntervalAngular";
			this.tickIntervalAngular.Size = new System.Drawing.Size(104, 20);
			this.tickIntervalAngular.TabIndex = 88;
			this.tickIntervalAngular.ValueChanged += new System.EventHandler(this.tickIntervalAngular_ValueChanged);
			this.tickIntervalAngular.Leave += new System.EventHandler(this.tickIntervalAngular_Leave);
			// 
			// label72
			// 
			this.label72.Location = new System.Drawing.Point(32, 72);
			this.label72.Name = "label72";
			this.label72.Size = new System.Drawing.Size(72, 16);
			this.label72.TabIndex = 87;
			this.label72.Text = "Ti&ck Interval:";
			this.label72.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickModeAngular
			// 
			this.tickModeAngular.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.tickModeAngular.Location = new System.Drawing.Point(104, 40);
			this.tickModeAngular.Name = "tickModeAngular";
			this.tickModeAngular.Size = new System.Drawing.Size(104, 21);
			this.tickModeAngular.TabIndex = 86;
			this.tickModeAngular.SelectedIndexChanged += new System.EventHandler(this.tickModeAngular_SelectedIndexChanged);
			// 
			// label73
			// 
			this.label73.Location = new System.Drawing.Point(40, 40);
			this.label73.Name = "label73";
			this.label73.Size = new System.Drawing.Size(64, 16);
			this.label73.TabIndex = 85;
			this.label73.Text = "&Tick Mode:";
			this.label73.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// userMaxAngular
			// 
			this.userMaxAngular.DecimalPlaces = 4;
			this.userMaxAngular.Location = new System.Drawing.Point(304, 96);
			this.userMaxAngular.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.userMaxAngular.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.userMaxAngular.Name = "userMaxAngular";
			this.userMaxAngular.Size = new System.Drawing.Size(104, 20);
			this.userMaxAngular.TabIndex = 98;
			this.userMaxAngular.ValueChanged += new System.EventHandler(this.userMaxAngular_ValueChanged);
			this.userMaxAngular.Leave += new System.EventHandler(this.userMaxAngular_Leave);
			// 
			// userMinAngular
			// 
			this.userMinAngular.DecimalPlaces = 4;
			this.userMinAngular.Location = new System.Drawing.Point(304, 72);
			this.userMinAngular.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.userMinAngular.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.userMinAngular.Name = "userMinAngular";
			this.userMinAngular.Size = new System.Drawing.Size(104, 20);
			this.userMinAngular.TabIndex = 96;
			this.userMinAngular.ValueChanged += new System.EventHandler(this.userMinAngular_ValueChanged);
			this.userMinAngular.Leave += new System.EventHandler(this.userMinAngular_Leave);
			// 
			// label74
			// 
			this.label74.Location = new System.Drawing.Point(248, 72);
			this.label74.Name = "label74";
			this.label74.Size = new System.Drawing.Size(56, 16);
			this.label74.TabIndex = 95;
			this.label74.Text = "&User Min:";
			this.label74.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// label75
			// 
			this.label75.Location = new System.Drawing.Point(248, 96);
			this.label75.Name = "label75";
			this.label75.Size = new System.Drawing.Size(56, 16);
			this.label75.TabIndex = 97;
			this.label75.Text = "Us&er Max:";
			this.label75.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// scaleAngular
			// 
			this.scaleAngular.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.scaleAngular.Location = new System.Drawing.Point(304, 40);
			this.scaleAngular.Name = "scaleAngular";
			this.scaleAngular.Size = new System.Drawing.Size(104, 21);
			this.scaleAngular.TabIndex = 94;
			this.scaleAngular.SelectedIndexChanged += new System.EventHandler(this.scaleAngular_SelectedIndexChanged);
			// 
			// label76
			// 
			this.label76.Location = new System.Drawing.Point(264, 40);
			this.label76.Name = "label76";
			this.label76.Size = new System.Drawing.Size(40, 16);
			this.label76.TabIndex = 93;
			this.label76.Text = "&Scale:";
			this.label76.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// groupBox18
			// 
			this.groupBox18.Location = new System.Drawing.Point(240, 16);
			this.groupBox18.Name = "groupBox18";
			this.groupBox18.Size = new System.Drawing.Size(176, 144);
			this.groupBox18.TabIndex = 99;
			this.groupBox18.TabStop = false;
			this.groupBox18.Text = "Scale Settings";
			// 
			// groupBox19
			// 
			this.groupBox19.Location = new System.Drawing.Point(24, 16);
			this.groupBox19.Name = "groupBox19";
			this.groupBox19.Size = new System.Drawing.Size(192, 128);
			this.groupBox19.TabIndex = 100;
			this.groupBox19.TabStop = false;
			this.groupBox19.Text = "Tick Settings";
			// 
			// tabPageRadialAxis
			// 
			this.tabPageRadialAxis.Controls.AddRange(new System.Windows.Forms.Control[] {
									this.axisPosRadial,
									this.label63,
									this.minorTicksRadial,
									this.label64,
									this.tickIntervalRadial,
									this.label66,
									this.tickModeRadial,
									this.label67,
									this.userMaxRadial,
									this.userMinRadial,
									this.label68,
									this.label69,
									this.scaleRadial,
									this.label70,
									this.groupBox16,
									this.groupBox17});
			this.tabPageRadialAxis.Location = new System.Drawing.Point(4, 22);
			this.tabPageRadialAxis.Name = "tabPageRadialAxis";
			this.tabPageRadialAxis.Size = new System.Drawing.Size(440, 222);
			this.tabPageRadialAxis.TabIndex = 8;
			this.tabPageRadialAxis.Text = "Radial";
			// 
			// axisPosRadial
			// 
			this.axisPosRadial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.axisPosRadial.Location = new System.Drawing.Point(104, 160);
			this.axisPosRadial.Name = "axisPosRadial";
			this.axisPosRadial.Size = new System.Drawing.Size(104, 21);
			this.axisPosRadial.TabIndex = 76;
			this.axisPosRadial.SelectedIndexChanged += new System.EventHandler(this.axisPosRadial_SelectedIndexChanged);
			// 
			// label63
			// 
			this.label63.Location = new System.Drawing.Point(32, 160);
			this.label63.Name = "label63";
			this.label63.Size = new System.Drawing.Size(72, 16);
			this.label63.TabIndex = 75;
			this.label63.Text = "Axis &Position:";
			this.label63.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// minorTicksRadial
			// 
			this.minorTicksRadial.Location = new System.Drawing.Point(104, 104);
			this.minorTicksRadial.Maximum = new decimal(new int[] {200,0,0,0});
			this.minorTicksRadial.Name = "minorTicksRadial";
			this.minorTicksRadial.Size = new System.Drawing.Size(64, 20);
			this.minorTicksRadial.TabIndex = 74;
			this.minorTicksRadial.ValueChanged += new System.EventHandler(this.minorTicksRadial_ValueChanged);
			this.minorTicksRadial.Leave += new System.EventHandler(this.minorTicksRadial_Leave);
			// 
			// label64
			// 
			this.label64.Location = new System.Drawing.Point(32, 104);
			this.label64.Name = "label64";
			this.label64.Size = new System.Drawing.Size(72, 16);
			this.label64.TabIndex = 73;
			this.label64.Text = "Mi&nor Ticks:";
			this.label64.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickIntervalRadial
			// 
			this.tickIntervalRadial.DecimalPlaces = 4;
			this.tickIntervalRadial.Location = new System.Drawing.Point(104, 72);
			this.tickIntervalRadial.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.tickIntervalRadial.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.tickIntervalRadial.Name = "tickIntervalRadial";
			this.tickIntervalRadial.Size = new System.Drawing.Size(104, 20);
			this.tickIntervalRadial.TabIndex = 72;
			this.tickIntervalRadial.ValueChanged += new System.EventHandler(this.tickIntervalRadial_ValueChanged);
			this.tickIntervalRadial.Leave += new System.EventHandler(this.tickIntervalRadial_Leave);
			// 
			// label66
			// 
			this.label66.Location = new System.Drawing.Point(32, 72);
			this.label66.Name = "label66";
			this.label66.Size = new System.Drawing.Size(72, 16);
			this.label66.TabIndex = 71;
			this.label66.Text = "Ti&ck Interval:";
			this.label66.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickModeRadial
			// 
			this.tickModeRadial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.tickModeRadial.Location = new System.Drawing.Point(104, 40);
			this.tickModeRadial.Name = "tickModeRadial";
			this.tickModeRadial.Size = new System.Drawing.Size(104, 21);
			this.tickModeRadial.TabIndex = 70;
			this.tickModeRadial.SelectedIndexChanged += new System.EventHandler(this.tickModeRadial_SelectedIndexChanged);
			// 
			// label67
			// 
			this.label67.Location = new System.Drawing.Point(40, 40);
			this.label67.Name = "label67";
			this.label67.Size = new System.Drawing.Size(64, 16);
			this.label67.TabIndex = 69;
			this.label67.Text = "&Tick Mode:";
			this.label67.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// userMaxRadial
			// 
			this.userMaxRadial.DecimalPlaces = 4;
			this.userMaxRadial.Location = new System.Drawing.Point(304, 96);
			this.userMaxRadial.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.userMaxRadial.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.userMaxRadial.Name = "userMaxRadial";
			this.userMaxRadial.Size = new System.Drawing.Size(104, 20);
			this.userMaxRadial.TabIndex = 82;
			this.userMaxRadial.ValueChanged += new System.EventHandler(this.userMaxRadial_ValueChanged);
			this.userMaxRadial.Leave += new System.EventHandler(this.userMaxRadial_Leave);
			// 
			// userMinRadial
			// 
			this.userMinRadial.DecimalPlaces = 4;
			this.userMinRadial.Location = new System.Drawing.Point(304, 72);
			this.userMinRadial.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.userMinRadial.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.userMinRadial.Name = "userMinRadial";
			this.userMinRadial.Size = new System.Drawing.Size(104, 20);
			this.userMinRadial.TabIndex = 80;
			this.userMinRadial.ValueChanged += new System.EventHandler(this.userMinRadial_ValueChanged);
			this.userMinRadial.Leave += new System.EventHandler(this.userMinRadial_Leave);
			// 
			// label68
			// 
			this.label68.Location = new System.Drawing.Point(248, 72);
			this.label68.Name = "label68";
			this.label68.Size = new System.Drawing.Size(56, 16);
			this.label68.TabIndex = 79;
			this.label68.Text = "&User Min:";
			this.label68.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// label69
			// 
			this.label69.Location = new System.Drawing.Point(248, 96);
			this.label69.Name = "label69";
			this.label69.Size = new System.Drawing.Size(56, 16);
			this.label69.TabIndex = 81;
			this.label69.Text = "Us&er Max:";
			this.label69.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// scaleRadial
			// 
			this.scaleRadial.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.scaleRadial.Location = new System.Drawing.Point(304, 40);
			this.scaleRadial.Name = "scaleRadial";
			this.scaleRadial.Size = new System.Drawing.Size(104, 21);
			this.scaleRadial.TabIndex = 78;
			this.scaleRadial.SelectedIndexChanged += new System.EventHandler(this.scaleRadial_SelectedIndexChanged);
			// 
			// label70
			// 
			this.label70.Location = new System.Drawing.Point(264, 40);
			this.label70.Name = "label70";
			this.label70.Size = new System.Drawing.Size(40, 16);
			this.label70.TabIndex = 77;
			this.label70.Text = "&Scale:";
			this.label70.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// groupBox16
			// 
			this.groupBox16.Location = new System.Drawing.Point(240, 16);
			this.groupBox16.Name = "groupBox16";
			this.groupBox16.Size = new System.Drawing.Size(176, 112);
			this.groupBox16.TabIndex = 83;
			this.groupBox16.TabStop = false;
			this.groupBox16.Text = "Scale Settings";
			// 
			// groupBox17
			// 
			this.groupBox17.Location = new System.Drawing.Point(24, 16);
			this.groupBox17.Name = "groupBox17";
			this.groupBox17.Size = new System.Drawing.Size(192, 128);
			this.groupBox17.TabIndex = 84;
			this.groupBox17.TabStop = false;
			this.groupBox17.Text = "Tick Settings";
			// 
			// tabPageXPrimeAxis
			// 
			this.tabPageXPrimeAxis.Controls.AddRange(new System.Windows.Forms.Control[] {
									this.label25,
									this.minorTicksXPrime,
									this.label26,
									this.tickCountXPrime,
									this.label27,
									this.tickIntervalXPrime,
									this.label28,
									this.tickModeXPrime,
									this.label29,
									this.userMaxXPrime,
									this.userMinXPrime,
									this.label30,
									this.label31,
									this.scaleXPrime,
									this.label32,
									this.groupBox6,
									this.groupBox7});
			this.tabPageXPrimeAxis.Location = new System.Drawing.Point(4, 22);
			this.tabPageXPrimeAxis.Name = "tabPageXPrimeAxis";
			this.tabPageXPrimeAxis.Size = new System.Drawing.Size(440, 222);
			this.tabPageXPrimeAxis.TabIndex = 2;
			this.tabPageXPrimeAxis.Text = "X Prime";
			// 
			// label25
			// 
			this.label25.Location = new System.Drawing.Point(24, 184);
			this.label25.Name = "label25";
			this.label25.Size = new System.Drawing.Size(392, 32);
			this.label25.TabIndex = 51;
			this.label25.Text = "Note that Tick Count takes precedence if both Tick Count and Tick Interval are sp" +
				"ecified.";
			// 
			// minorTicksXPrime
			// 
			this.minorTicksXPrime.Location = new System.Drawing.Point(104, 136);
			this.minorTicksXPrime.Maximum = new decimal(new int[] {200,0,0,0});
			this.minorTicksXPrime.Name = "minorTicksXPrime";
			this.minorTicksXPrime.Size = new System.Drawing.Size(64, 20);
			this.minorTicksXPrime.TabIndex = 42;
			this.minorTicksXPrime.ValueChanged += new System.EventHandler(this.minorTicksXPrime_ValueChanged);
			this.minorTicksXPrime.Leave += new System.EventHandler(this.minorTicksXPrime_Leave);
			// 
			// label26
			// 
			this.label26.Location = new System.Drawing.Point(32, 136);
			this.label26.Name = "label26";
			this.label26.Size = new System.Drawing.Size(72, 16);
			this.label26.TabIndex = 41;
			this.label26.Text = "Mi&nor Ticks:";
			this.label26.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickCountXPrime
			// 
			this.tickCountXPrime.Location = new System.Drawing.Point(104, 104);
			this.tickCountXPrime.Maximum = new decimal(new int[] {500,0,0,0});
			this.tickCountXPrime.Name = "tickCountXPrime";
			this.tickCountXPrime.Size = new System.Drawing.Size(64, 20);
			this.tickCountXPrime.TabIndex = 40;
			this.tickCountXPrime.ValueChanged += new System.EventHandler(this.tickCountXPrime_ValueChanged);
			this.tickCountXPrime.Leave += new System.EventHandler(this.tickCountXPrime_Leave);
			// 
			// label27
			// 
			this.label27.Location = new System.Drawing.Point(32, 104);
			this.label27.Name = "label27";
			this.label27.Size = new System.Drawing.Size(72, 16);
			this.label27.TabIndex = 39;
			this.label27.Text = "Tic&k Count:";
			this.label27.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickIntervalXPrime
			// 
			this.tickIntervalXPrime.DecimalPlaces = 4;
			this.tickIntervalXPrime.Location = new System.Drawing.Point(104, 72);
			this.tickIntervalXPrime.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.tickIntervalXPrime.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.tickIntervalXPrime.Name = "tickIntervalXPrime";
			this.tickIntervalXPrime.Size = new System.Drawing.Size(104, 20);
			this.tickIntervalXPrime.TabIndex = 38;
			this.tickIntervalXPrime.ValueChanged += new System.EventHandler(this.tickIntervalXPrime_ValueChanged);
			this.tickIntervalXPrime.Leave += new System.EventHandler(this.tickIntervalXPrime_Leave);
			// 
			// label28
			// 
			this.label28.Location = new System.Drawing.Point(32, 72);
			this.label28.Name = "label28";
			this.label28.Size = new System.Drawing.Size(72, 16);
			this.label28.TabIndex = 37;
			this.label28.Text = "Ti&ck Interval:";
			this.label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickModeXPrime
			// 
			this.tickModeXPrime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.tickModeXPrime.Location = new System.Drawing.Point(104, 40);
			this.tickModeXPrime.Name = "tickModeXPrime";
			this.tickModeXPrime.Size = new System.Drawing.Size(104, 21);
			this.tickModeXPrime.TabIndex = 36;
			this.tickModeXPrime.SelectedIndexChanged += new System.EventHandler(this.tickModeXPrime_SelectedIndexChanged);
			// 
			// label29
			// 
			this.label29.Location = new System.Drawing.Point(40, 40);
			this.label29.Name = "label29";
			this.label29.Size = new System.Drawing.Size(64, 16);
			this.label29.TabIndex = 35;
			this.label29.Text = "&Tick Mode:";
			this.label29.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// userMaxXPrime
			// 
			this.userMaxXPrime.DecimalPlaces = 4;
			this.userMaxXPrime.Location = new System.Drawing.Point(304, 96);
			this.userMaxXPrime.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.userMaxXPrime.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.userMaxXPrime.Name = "userMaxXPrime";
			this.userMaxXPrime.Size = new System.Drawing.Size(104, 20);
			this.userMaxXPrime.TabIndex = 48;
			this.userMaxXPrime.ValueChanged += new System.EventHandler(this.userMaxXPrime_ValueChanged);
			this.userMaxXPrime.Leave += new System.EventHandler(this.userMaxXPrime_Leave);
			// 
			// userMinXPrime
			// 
			this.userMinXPrime.DecimalPlaces = 4;
			this.userMinXPrime.Location = new System.Drawing.Point(304, 72);
			this.userMinXPrime.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.userMinXPrime.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.userMinXPrime.Name = "userMinXPrime";
			this.userMinXPrime.Size = new System.Drawing.Size(104, 20);
			this.userMinXPrime.TabIndex = 46;
			this.userMinXPrime.ValueChanged += new System.EventHandler(this.userMinXPrime_ValueChanged);
			this.userMinXPrime.Leave += new System.EventHandler(this.userMinXPrime_Leave);
			// 
			// label30
			// 
			this.label30.Location = new System.Drawing.Point(248, 72);
			this.label30.Name = "label30";
			this.label30.Size = new System.Drawing.Size(56, 16);
			this.label30.TabIndex = 45;
			this.label30.Text = "&User Min:";
			this.label30.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// label31
			// 
			this.label31.Location = new System.Drawing.Point(248, 96);
			this.label31.Name = "label31";
			this.label31.Size = new System.Drawing.Size(56, 16);
			this.label31.TabIndex = 47;
			this.label31.Text = "Us&er Max:";
			this.label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// scaleXPrime
			// 
			this.scaleXPrime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.scaleXPrime.Location = new System.Drawing.Point(304, 40);
			this.scaleXPrime.Name = "scaleXPrime";
			this.scaleXPrime.Size = new System.Drawing.Size(104, 21);
			this.scaleXPrime.TabIndex = 44;
			this.scaleXPrime.SelectedIndexChanged += new System.EventHandler(this.scaleXPrime_SelectedIndexChanged);
			// 
			// label32
			// 
			this.label32.Location = new System.Drawing.Point(264, 40);
			this.label32.Name = "label32";
			this.label32.Size = new System.Drawing.Size(40, 16);
			this.label32.TabIndex = 43;
			this.label32.Text = "&Scale:";
			this.label32.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// groupBox6
			// 
			this.groupBox6.Location = new System.Drawing.Point(240, 16);
			this.groupBox6.Name = "groupBox6";
			this.groupBox6.Size = new System.Drawing.Size(176, 112);
			this.groupBox6.TabIndex = 49;
			this.groupBox6.TabStop = false;
			this.groupBox6.Text = "Scale Settings";
			// 
			// groupBox7
			// 
			this.groupBox7.Location = new System.Drawing.Point(24, 16);
			this.groupBox7.Name = "groupBox7";
			this.groupBox7.Size = new System.Drawing.Size(192, 152);
			this.groupBox7.TabIndex = 50;
			this.groupBox7.TabStop = false;
			this.groupBox7.Text = "Tick Settings";
			// 
			// tabPageYPrimeAxis
			// 
			this.tabPageYPrimeAxis.Controls.AddRange(new System.Windows.Forms.Control[] {
									this.label33,
									this.minorTicksYPrime,
									this.label34,
									this.tickCountYPrime,
									this.label35,
									this.tickIntervalYPrime,
									this.label36,
									this.tickModeYPrime,
									this.label37,
									this.userMaxYPrime,
									this.userMinYPrime,
									this.label38,
									this.label39,
									this.scaleYPrime,
									this.label40,
									this.groupBox8,
									this.groupBox9});
			this.tabPageYPrimeAxis.Location = new System.Drawing.Point(4, 22);
			this.tabPageYPrimeAxis.Name = "tabPageYPrimeAxis";
			this.tabPageYPrimeAxis.Size = new System.Drawing.Size(440, 222);
			this.tabPageYPrimeAxis.TabIndex = 3;
			this.tabPageYPrimeAxis.Text = "YPrime";
			// 
			// label33
			// 
			this.label33.Location = new System.Drawing.Point(24, 184);
			this.label33.Name = "label33";
			this.label33.Size = new System.Drawing.Size(392, 32);
			this.label33.TabIndex = 68;
			this.label33.Text = "Note that Tick Count takes precedence if both Tick Count and Tick Interval are sp" +
				"ecified.";
			// 
			// minorTicksYPrime
			// 
			this.minorTicksYPrime.Location = new System.Drawing.Point(104, 136);
			this.minorTicksYPrime.Maximum = new decimal(new int[] {200,0,0,0});
			this.minorTicksYPrime.Name = "minorTicksYPrime";
			this.minorTicksYPrime.Size = new System.Drawing.Size(64, 20);
			this.minorTicksYPrime.TabIndex = 59;
			this.minorTicksYPrime.ValueChanged += new System.EventHandler(this.minorTicksYPrime_ValueChanged);
			this.minorTicksYPrime.Leave += new System.EventHandler(this.minorTicksYPrime_Leave);
			// 
			// label34
			// 
			this.label34.Location = new System.Drawing.Point(32, 136);
			this.label34.Name = "label34";
			this.label34.Size = new System.Drawing.Size(72, 16);
			this.label34.TabIndex = 58;
			this.label34.Text = "Mi&nor Ticks:";
			this.label34.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickCountYPrime
			// 
			this.tickCountYPrime.Location = new System.Drawing.Point(104, 104);
			this.tickCountYPrime.Maximum = new decimal(new int[] {500,0,0,0});
			this.tickCountYPrime.Name = "tickCountYPrime";
			this.tickCountYPrime.Size = new System.Drawing.Size(64, 20);
			this.tickCountYPrime.TabIndex = 57;
			this.tickCountYPrime.ValueChanged += new System.EventHandler(this.tickCountYPrime_ValueChanged);
			this.tickCountYPrime.Leave += new System.EventHandler(this.tickCountYPrime_Leave);
			// 
			// label35
			// 
			this.label35.Location = new System.Drawing.Point(32, 104);
			this.label35.Name = "label35";
			this.label35.Size = new System.Drawing.Size(72, 16);
			this.label35.TabIndex = 56;
			this.label35.Text = "Tic&k Count:";
			this.label35.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickIntervalYPrime
			// 
			this.tickIntervalYPrime.DecimalPlaces = 4;
			this.tickIntervalYPrime.Location = new System.Drawing.Point(104, 72);
			this.tickIntervalYPrime.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.tickIntervalYPrime.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.tickIntervalYPrime.Name = "tickIntervalYPrime";
			this.tickIntervalYPrime.Size = new System.Drawing.Size(104, 20);
			this.tickIntervalYPrime.TabIndex = 55;
			this.tickIntervalYPrime.ValueChanged += new System.EventHandler(this.tickIntervalYPrime_ValueChanged);
			this.tickIntervalYPrime.Leave += new System.EventHandler(this.tickIntervalYPrime_Leave);
			// 
			// label36
			// 
			this.label36.Location = new System.Drawing.Point(32, 72);
			this.label36.Name = "label36";
			this.label36.Size = new System.Drawing.Size(72, 16);
			this.label36.TabIndex = 54;
			this.label36.Text = "Ti&ck Interval:";
			this.label36.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// tickModeYPrime
			// 
			this.tickModeYPrime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.tickModeYPrime.Location = new System.Drawing.Point(104, 40);
			this.tickModeYPrime.Name = "tickModeYPrime";
			this.tickModeYPrime.Size = new System.Drawing.Size(104, 21);
			this.tickModeYPrime.TabIndex = 53;
			this.tickModeYPrime.SelectedIndexChanged += new System.EventHandler(this.tickModeYPrime_SelectedIndexChanged);
			// 
			// label37
			// 
			this.label37.Location = new System.Drawing.Point(40, 40);
			this.label37.Name = "label37";
			this.label37.Size = new System.Drawing.Size(64, 16);
			this.label37.TabIndex = 52;
			this.label37.Text = "&Tick Mode:";
			this.label37.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// userMaxYPrime
			// 
			this.userMaxYPrime.DecimalPlaces = 4;
			this.userMaxYPrime.Location = new System.Drawing.Point(304, 96);
			this.userMaxYPrime.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.userMaxYPrime.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.userMaxYPrime.Name = "userMaxYPrime";
			this.userMaxYPrime.Size = new System.Drawing.Size(104, 20);
			this.userMaxYPrime.TabIndex = 65;
			this.userMaxYPrime.ValueChanged += new System.EventHandler(this.userMaxYPrime_ValueChanged);
			this.userMaxYPrime.Leave += new System.EventHandler(this.userMaxYPrime_Leave);
			// 
			// userMinYPrime
			// 
			this.userMinYPrime.DecimalPlaces = 4;
			this.userMinYPrime.Location = new System.Drawing.Point(304, 72);
			this.userMinYPrime.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.userMinYPrime.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.userMinYPrime.Name = "userMinYPrime";
			this.userMinYPrime.Size = new System.Drawing.Size(104, 20);
			this.userMinYPrime.TabIndex = 63;
			this.userMinYPrime.ValueChanged += new System.EventHandler(this.userMinYPrime_ValueChanged);
			this.userMinYPrime.Leave += new System.EventHandler(this.userMinYPrime_Leave);
			// 
			// label38
			// 
			this.label38.Location = new System.Drawing.Point(248, 72);
			this.label38.Name = "label38";
			this.label38.Size = new System.Drawing.Size(56, 16);
			this.label38.TabIndex = 62;
			this.label38.Text = "&User Min:";
			this.label38.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// label39
			// 
			this.label39.Location = new System.Drawing.Point(248, 96);
			this.label39.Name = "label39";
			this.label39.Size = new System.Drawing.Size(56, 16);
			this.label39.TabIndex = 64;
			this.label39.Text = "Us&er Max:";
			this.label39.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// scaleYPrime
			// 
			this.scaleYPrime.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.scaleYPrime.Location = new System.Drawing.Point(304, 40);
			this.scaleYPrime.Name = "scaleYPrime";
			this.scaleYPrime.Size = new System.Drawing.Size(104, 21);
			this.scaleYPrime.TabIndex = 61;
			this.scaleYPrime.SelectedIndexChanged += new System.EventHandler(this.scaleYPrime_SelectedIndexChanged);
			// 
			// label40
			// 
			this.label40.Location = new System.Drawing.Point(264, 40);
			this.label40.Name = "label40";
			this.label40.Size = new System.Drawing.Size(40, 16);
			this.label40.TabIndex = 60;
			this.label40.Text = "&Scale:";
			this.label40.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// groupBox8
			// 
			this.groupBox8.Location = new System.Drawing.Point(240, 16);
			this.groupBox8.Name = "groupBox8";
			this.groupBox8.Size = new System.Drawing.Size(176, 112);
			this.groupBox8.TabIndex = 66;
			this.groupBox8.TabStop = false;
			this.groupBox8.Text = "Scale Settings";
			// 
			// groupBox9
			// 
			this.groupBox9.Location = new System.Drawing.Point(24, 16);
			this.groupBox9.Name = "groupBox9";
			this.groupBox9.Size = new System.Drawing.Size(192, 152);
			this.groupBox9.TabIndex = 67;
			this.groupBox9.TabStop = false;
			this.groupBox9.Text = "Tick Settings";
			// 
			// groupBox3
			// 
			this.groupBox3.Location = new System.Drawing.Point(8, 16);
			this.groupBox3.Name = "groupBox3";
			this.groupBox3.Size = new System.Drawing.Size(480, 128);
			this.groupBox3.TabIndex = 36;
			this.groupBox3.TabStop = false;
			this.groupBox3.Text = "Grid Settings";
			// 
			// backgroundButton
			// 
			this.backgroundButton.Location = new System.Drawing.Point(384, 32);
			this.backgroundButton.Name = "backgroundButton";
			this.backgroundButton.Size = new System.Drawing.Size(88, 23);
			this.backgroundButton.TabIndex = 17;
			this.backgroundButton.Text = "Background...";
			this.backgroundButton.Click += new System.EventHandler(this.backgroundButton_Click);
			// 
			// limitLineMode
			// 
			this.limitLineMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.limitLineMode.Location = new System.Drawing.Point(384, 64);
			this.limitLineMode.Name = "limitLineMode";
			this.limitLineMode.Size = new System.Drawing.Size(88, 21);
			this.limitLineMode.TabIndex = 36;
			this.limitLineMode.SelectedIndexChanged += new System.EventHandler(this.limitLineMode_SelectedIndexChanged);
			// 
			// label78
			// 
			this.label78.Location = new System.Drawing.Point(320, 64);
			this.label78.Name = "label78";
			this.label78.Size = new System.Drawing.Size(64, 16);
			this.label78.TabIndex = 35;
			this.label78.Text = "&Limit Lines:";
			this.label78.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// label79
			// 
			this.label79.Location = new System.Drawing.Point(320, 88);
			this.label79.Name = "label79";
			this.label79.Size = new System.Drawing.Size(64, 16);
			this.label79.TabIndex = 37;
			this.label79.Text = "&High Value:";
			this.label79.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// label80
			// 
			this.label80.Location = new System.Drawing.Point(320, 112);
			this.label80.Name = "label80";
			this.label80.Size = new System.Drawing.Size(64, 16);
			this.label80.TabIndex = 38;
			this.label80.Text = "Low &Value:";
			this.label80.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
			// 
			// highValue
			// 
			this.highValue.DecimalPlaces = 4;
			this.highValue.Location = new System.Drawing.Point(384, 88);
			this.highValue.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.highValue.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.highValue.Name = "highValue";
			this.highValue.Size = new System.Drawing.Size(88, 20);
			this.highValue.TabIndex = 35;
			this.highValue.ValueChanged += new System.EventHandler(this.highValue_ValueChanged);
			this.highValue.Leave += new System.EventHandler(this.highValue_Leave);
			// 
			// lowValue
			// 
			this.lowValue.DecimalPlaces = 4;
			this.lowValue.Location = new System.Drawing.Point(384, 112);
			this.lowValue.Maximum = new decimal(new int[] {1000000000,0,0,0});
			this.lowValue.Minimum = new decimal(new int[] {1000000000,0,0,-2147483648});
			this.lowValue.Name = "lowValue";
			this.lowValue.Size = new System.Drawing.Size(88, 20);
			this.lowValue.TabIndex = 39;
			this.lowValue.ValueChanged += new System.EventHandler(this.lowValue_ValueChanged);
			this.lowValue.Leave += new System.EventHandler(this.lowValue_Leave);
			// 
			// AxisPage
			// 
			this.Controls.AddRange(new System.Windows.Forms.Control[] {
									this.lowValue,
									this.label80,
									this.label79,
									this.backgroundButton,
									this.tabControl1,
									this.marginBottom,
									this.label11,
									this.marginTop,
									this.label10,
									this.marginRight,
									this.label9,
									this.marginLeft,
									this.label8,
									this.heightEdit,
									this.label5,
									this.widthEdit,
									this.label4,
									this.yLocationEdit,
									this.label3,
									this.xLocationEdit,
									this.label2,
									this.limitLineMode,
									this.label78,
									this.highValue,
									this.groupBox3});
			this.Name = "AxisPage";
			this.Size = new System.Drawing.Size(500, 430);
			this.VisibleChanged += new System.EventHandler(this.AxisPage_VisibleChanged);
			((ISupportInitialize)(marginBottom)).EndInit();
			((ISupportInitialize)(marginTop)).EndInit();
			((ISupportInitialize)(marginRight)).EndInit();
			((ISupportInitialize)(marginLeft)).EndInit();
			((ISupportInitialize)(heightEdit)).EndInit();
			((ISupportInitialize)(widthEdit)).EndInit();
			((ISupportInitialize)(yLocationEdit)).EndInit();
			((ISupportInitialize)(xLocationEdit)).EndInit();
			tabControl1.ResumeLayout(false);
			tabPageXAxis.ResumeLayout(false);
			((ISupportInitialize)(minorTicksX)).EndInit();
			((ISupportInitialize)(tickCountX)).EndInit();
			((ISupportInitialize)(tickIntervalX)).EndInit();
			((ISupportInitialize)(userMaxX)).EndInit();
			((ISupportInitialize)(userMinX)).EndInit();
			tabPageYAxis.ResumeLayout(false);
			((ISupportInitialize)(minorTicksY)).EndInit();
			((ISupportInitialize)(tickCountY)).EndInit();
			((ISupportInitialize)(tickIntervalY)).EndInit();
			((ISupportInitialize)(userMaxY)).EndInit();
			((ISupportInitialize)(userMinY)).EndInit();
			tabPage3DXAxis.ResumeLayout(false);
			((ISupportInitialize)(minorTicks3DX)).EndInit();
			((ISupportInitialize)(tickCount3DX)).EndInit();
			((ISupportInitialize)(tickInterval3DX)).EndInit();
			((ISupportInitialize)(userMax3DX)).EndInit();
			((ISupportInitialize)(userMin3DX)).EndInit();
			tabPage3DYAxis.ResumeLayout(false);
			((ISupportInitialize)(minorTicks3DY)).EndInit();
			((ISupportInitialize)(tickCount3DY)).EndInit();
			((ISupportInitialize)(tickInterval3DY)).EndInit();
			((ISupportInitialize)(userMax3DY)).EndInit();
			((ISupportInitialize)(userMin3DY)).EndInit();
			tabPage3DZAxis.ResumeLayout(false);
			((ISupportInitialize)(minorTicks3DZ)).EndInit();
			((ISupportInitialize)(tickCount3DZ)).EndInit();
			((ISupportInitialize)(tickInterval3DZ)).EndInit();
			((ISupportInitialize)(userMax3DZ)).EndInit();
			((ISupportInitialize)(userMin3DZ)).EndInit();
			tabPageAngularAxis.ResumeLayout(false);
			((ISupportInitialize)(degPerRevAngular)).EndInit();
			((ISupportInitialize)(minorTicksAngular)).EndInit();
			((ISupportInitialize)(tickIntervalAngular)).EndInit();
			((ISupportInitialize)(userMaxAngular)).EndInit();
			((ISupportInitialize)(userMinAngular)).EndInit();
			tabPageRadialAxis.ResumeLayout(false);
			((ISupportInitialize)(minorTicksRadial)).EndInit();
			((ISupportInitialize)(tickIntervalRadial)).EndInit();
			((ISupportInitialize)(userMaxRadial)).EndInit();
			((ISupportInitialize)(userMinRadial)).EndInit();
			tabPageXPrimeAxis.ResumeLayout(false);
			((ISupportInitialize)(minorTicksXPrime)).EndInit();
			((ISupportInitialize)(tickCountXPrime)).EndInit();
			((ISupportInitialize)(tickIntervalXPrime)).EndInit();
			((ISupportInitialize)(userMaxXPrime)).EndInit();
			((ISupportInitialize)(userMinXPrime)).EndInit();
			tabPageYPrimeAxis.ResumeLayout(false);
			((ISupportInitialize)(minorTicksYPrime)).EndInit();
			((ISupportInitialize)(tickCountYPrime)).EndInit();
			((ISupportInitialize)(tickIntervalYPrime)).EndInit();
			((ISupportInitialize)(userMaxYPrime)).EndInit();
			((ISupportInitialize)(userMinYPrime)).EndInit();
			((ISupportInitialize)(highValue)).EndInit();
			((ISupportInitialize)(lowValue)).EndInit();
			this.ResumeLayout(false);
		}
	}
}
