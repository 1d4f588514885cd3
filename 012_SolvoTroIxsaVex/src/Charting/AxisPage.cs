/*
 * Shows a chart's grid and axis settings as numeric spinners and drop-downs on a tab page.
 * InitPage takes the chart and its owning property sheet. It then copies into the controls the
 * grid's location, size, axis margins and limit lines, plus the scale, tick and range settings of
 * nine axes: X, Y, X-prime, Y-prime, the three 3D axes, radial and angular. The Fill...Combo
 * helpers load each drop-down with enum values and select the current one by position. The
 * initializingPage flag stays raised for the whole fill, so change events fired by these
 * assignments can be told apart from user edits.
 */
namespace SolvoTro.IxsaVex.Charting {
	using System.Resources;
	using System.Drawing;
	using System.Drawing.Design;
	using System.Drawing.Drawing2D;
	using System.ComponentModel;
	using System.ComponentModel.Design; 
	using System.Windows.Forms;
	using System.Windows.Forms.Design;
	using Microsoft.Win32;
	using System.Web;
	
	public partial class AxisPage : TabPage, IPropertyPage {
		private System.Windows.Forms.NumericUpDown marginBottom;
		private System.Windows.Forms.Label label11;
		private System.Windows.Forms.NumericUpDown marginTop;
		private System.Windows.Forms.Label label10;
		private System.Windows.Forms.NumericUpDown marginRight;
		private System.Windows.Forms.Label label9;
		private System.Windows.Forms.NumericUpDown marginLeft;
		private System.Windows.Forms.Label label8;
		private System.Windows.Forms.NumericUpDown heightEdit;
		private System.Windows.Forms.Label label5;
		private System.Windows.Forms.NumericUpDown widthEdit;
		private System.Windows.Forms.Label label4;
		private System.Windows.Forms.NumericUpDown yLocationEdit;
		private System.Windows.Forms.Label label3;
		private System.Windows.Forms.NumericUpDown xLocationEdit;
		private System.Windows.Forms.Label label2;
		internal IxsaVexPropertySheet propSheet;
		/// <summary>
		/// One tab page per axis kind follows. The per-axis controls after it share a naming
		/// pattern of setting name plus axis suffix (Y, X, XPrime, YPrime, 3DX, 3DY, 3DZ, Radial,
		/// Angular), and InitPage fills each group from the matching chart.Grid axis.
		/// </summary>
		private System.Windows.Forms.TabControl tabControl1;
		private System.Windows.Forms.TabPage tabPageXAxis;
		private System.Windows.Forms.TabPage tabPageYAxis;
		private System.Windows.Forms.ComboBox scaleY;
		private System.Windows.Forms.Label label6;
		private System.Windows.Forms.Label label7;
		private System.Windows.Forms.Label label12;
		private System.Windows.Forms.NumericUpDown userMinY;
		private System.Windows.Forms.NumericUpDown userMaxY;
		private System.Windows.Forms.ComboBox tickModeY;
		private System.Windows.Forms.Label label13;
		private System.Windows.Forms.NumericUpDown tickIntervalY;
		private System.Windows.Forms.Label label14;
		private System.Windows.Forms.NumericUpDown tickCountY;
		private System.Windows.Forms.Label label15;
		private System.Windows.Forms.NumericUpDown minorTicksY;
		private System.Windows.Forms.Label label16;
		private System.Windows.Forms.GroupBox groupBox1;
		private System.Windows.Forms.GroupBox groupBox2;
		private System.Windows.Forms.Label label17;
		private System.Windows.Forms.GroupBox groupBox3;
		private System.Windows.Forms.Label label1;
		private System.Windows.Forms.NumericUpDown minorTicksX;
		private System.Windows.Forms.Label label18;
		private System.Windows.Forms.NumericUpDown tickCountX;
		private System.Windows.Forms.Label label19;
		private System.Windows.Forms.NumericUpDown tickIntervalX;
		private System.Windows.Forms.Label label20;
		private System.Windows.Forms.ComboBox tickModeX;
		private System.Windows.Forms.Label label21;
		private System.Windows.Forms.NumericUpDown userMaxX;
		private System.Windows.Forms.NumericUpDown userMinX;
		private System.Windows.Forms.Label label22;
		private System.Windows.Forms.Label label23;
		private System.Windows.Forms.ComboBox scaleX;
		private System.Windows.Forms.Label label24;
		private System.Windows.Forms.GroupBox groupBox4;
		private System.Windows.Forms.GroupBox groupBox5;
		private System.Windows.Forms.TabPage tabPageXPrimeAxis;
		private System.Windows.Forms.TabPage tabPageYPrimeAxis;
		private System.Windows.Forms.TabPage tabPage3DXAxis;
		private System.Windows.Forms.TabPage tabPage3DYAxis;
		private System.Windows.Forms.TabPage tabPage3DZAxis;
		private System.Windows.Forms.TabPage tabPageAngularAxis;
		private System.Windows.Forms.TabPage tabPageRadialAxis;
		private System.Windows.Forms.Label label25;
		private System.Windows.Forms.NumericUpDown minorTicksXPrime;
		private System.Windows.Forms.Label label26;
		private System.Windows.Forms.NumericUpDown tickCountXPrime;
		private System.Windows.Forms.Label label27;
		private System.Windows.Forms.NumericUpDown tickIntervalXPrime;
		private System.Windows.Forms.Label label28;
		private System.Windows.Forms.ComboBox tickModeXPrime;
		private System.Windows.Forms.Label label29;
		private System.Windows.Forms.NumericUpDown userMinXPrime;
		private System.Windows.Forms.Label label30;
		private System.Windows.Forms.Label label31;
		private System.Windows.Forms.ComboBox scaleXPrime;
		private System.Windows.Forms.Label label32;
		private System.Windows.Forms.GroupBox groupBox6;
		private System.Windows.Forms.GroupBox groupBox7;
		private System.Windows.Forms.NumericUpDown userMaxXPrime;
		private System.Windows.Forms.Label label33;
		private System.Windows.Forms.NumericUpDown minorTicksYPrime;
		private System.Windows.Forms.Label label34;
		private System.Windows.Forms.NumericUpDown tickCountYPrime;
		private System.Windows.Forms.Label label35;
		private System.Windows.Forms.NumericUpDown tickIntervalYPrime;
		private System.Windows.Forms.Label label36;
		private System.Windows.Forms.ComboBox tickModeYPrime;
		private System.Windows.Forms.Label label37;
		private System.Windows.Forms.NumericUpDown userMaxYPrime;
		private System.Windows.Forms.NumericUpDown userMinYPrime;
		private System.Windows.Forms.Label label38;
		private System.Windows.Forms.Label label39;
		private System.Windows.Forms.ComboBox scaleYPrime;
		private System.Windows.Forms.Label label40;
		private System.Windows.Forms.GroupBox groupBox8;
		private System.Windows.Forms.GroupBox groupBox9;
		private System.Windows.Forms.Label label41;
		private System.Windows.Forms.NumericUpDown minorTicks3DX;
		private System.Windows.Forms.Label label42;
		private System.Windows.Forms.NumericUpDown tickCount3DX;
		private System.Windows.Forms.Label label43;
		private System.Windows.Forms.NumericUpDown tickInterval3DX;
		private System.Windows.Forms.Label label44;
		private System.Windows.Forms.ComboBox tickMode3DX;
		private System.Windows.Forms.Label label45;
		private System.Windows.Forms.NumericUpDown userMax3DX;
		private System.Windows.Forms.NumericUpDown userMin3DX;
		private System.Windows.Forms.Label lb2;
		private System.Windows.Forms.Label label47;
		private System.Windows.Forms.ComboBox scale3DX;
		private System.Windows.Forms.Label lb1;
		private System.Windows.Forms.GroupBox groupBox10;
		private System.Windows.Forms.GroupBox groupBox11;
		private System.Windows.Forms.Label label46;
		private System.Windows.Forms.NumericUpDown minorTicks3DY;
		private System.Windows.Forms.Label label48;
		private System.Windows.Forms.NumericUpDown tickCount3DY;
		private System.Windows.Forms.Label label49;
		private System.Windows.Forms.NumericUpDown tickInterval3DY;
		private System.Windows.Forms.Label label50;
		private System.Windows.Forms.ComboBox tickMode3DY;
		private System.Windows.Forms.Label label51;
		private System.Windows.Forms.NumericUpDown userMax3DY;
		private System.Windows.Forms.NumericUpDown userMin3DY;
		private System.Windows.Forms.Label label52;
		private System.Windows.Forms.Label label53;
		private System.Windows.Forms.ComboBox scale3DY;
		private System.Windows.Forms.Label label54;
		private System.Windows.Forms.GroupBox groupBox12;
		private System.Windows.Forms.GroupBox groupBox13;
		private System.Windows.Forms.Label label55;
		private System.Windows.Forms.NumericUpDown minorTicks3DZ;
		private System.Windows.Forms.Label label56;
		private System.Windows.Forms.NumericUpDown tickCount3DZ;
		private System.Windows.Forms.Label label57;
		private System.Windows.Forms.NumericUpDown tickInterval3DZ;
		private System.Windows.Forms.Label label58;
		private System.Windows.Forms.ComboBox tickMode3DZ;
		private System.Windows.Forms.Label label59;
		private System.Windows.Forms.NumericUpDown userMax3DZ;
		private System.Windows.Forms.NumericUpDown userMin3DZ;
		private System.Windows.Forms.Label label60;
		private System.Windows.Forms.Label label61;
		private System.Windows.Forms.ComboBox scale3DZ;
		private System.Windows.Forms.Label label62;
		private System.Windows.Forms.GroupBox groupBox14;
		private System.Windows.Forms.GroupBox groupBox15;
		private System.Windows.Forms.Label label64;
		private System.Windows.Forms.Label label66;
		private System.Windows.Forms.Label label67;
		private System.Windows.Forms.Label label68;
		private System.Windows.Forms.Label label69;
		private System.Windows.Forms.Label label70;
		private System.Windows.Forms.GroupBox groupBox16;
		private System.Windows.Forms.GroupBox groupBox17;
		/// <summary>
		/// The radial and angular groups have no tick-count spinner, unlike the other axes. The
		/// angular group adds a degrees-per-revolution spinner, and both polar groups add a
		/// position drop-down.
		/// </summary>
		private System.Windows.Forms.NumericUpDown minorTicksRadial;
		private System.Windows.Forms.NumericUpDown tickIntervalRadial;
		private System.Windows.Forms.ComboBox tickModeRadial;
		private System.Windows.Forms.NumericUpDown userMaxRadial;
		private System.Windows.Forms.NumericUpDown userMinRadial;
		private System.Windows.Forms.ComboBox scaleRadial;
		private System.Windows.Forms.Label label63;
		private System.Windows.Forms.ComboBox axisPosRadial;
		private System.Windows.Forms.Label label65;
		private System.Windows.Forms.Label label71;
		private System.Windows.Forms.Label label72;
		private System.Windows.Forms.Label label73;
		private System.Windows.Forms.Label label74;
		private System.Windows.Forms.Label label75;
		private System.Windows.Forms.Label label76;
		private System.Windows.Forms.GroupBox groupBox18;
		private System.Windows.Forms.GroupBox groupBox19;
		private System.Windows.Forms.ComboBox axisPosAngular;
		private System.Windows.Forms.NumericUpDown minorTicksAngular;
		private System.Windows.Forms.NumericUpDown tickIntervalAngular;
		private System.Windows.Forms.ComboBox tickModeAngular;
		private System.Windows.Forms.NumericUpDown userMaxAngular;
		private System.Windows.Forms.NumericUpDown userMinAngular;
		private System.Windows.Forms.ComboBox scaleAngular;
		private System.Windows.Forms.Label label77;
		private System.Windows.Forms.NumericUpDown degPerRevAngular;
		private System.Windows.Forms.Button backgroundButton;
		private System.Windows.Forms.Label label78;
		/// <summary>
		/// Limit-line controls: the mode drop-down plus the high and low value spinners, all filled
		/// from chart.Grid.LimitLines.
		/// </summary>
		private System.Windows.Forms.ComboBox limitLineMode;
		private System.Windows.Forms.Label label79;
		private System.Windows.Forms.Label label80;
		private System.Windows.Forms.NumericUpDown highValue;
		private System.Windows.Forms.NumericUpDown lowValue;
		/// <summary>
		/// Holds non-control components for disposal; it can still be null when Dispose runs, which
		/// is why Dispose checks it.
		/// </summary>
		private System.ComponentModel.Container components = null;

		/// <summary>
		/// The chart whose Grid supplies every value shown; it stays null until InitPage is called.
		/// </summary>
		internal Chart chart = null;
		/// <summary>
		/// True only while InitPage is copying values into the controls.
		/// </summary>
		internal bool  initializingPage = false;
		internal	AxisBase	axisSelected = null;

		/// <summary>
		/// Builds the child controls before anything else, because InitPage writes straight into
		/// them; the caption shown on the tab is set afterwards.
		/// </summary>
		public AxisPage() {
			InitializeComponent();
			this.Text = "Grid/Axis";
		}

		/// <summary>
		/// Stores the chart and sheet first, then fills the controls group by group; every value
		/// read comes from c.Grid, so c and its Grid must be non-null. Setting NumericUpDown.Value
		/// throws ArgumentOutOfRangeException when the value lies outside the control's Minimum and
		/// Maximum, so the spinner ranges must cover whatever the chart holds.
		/// </summary>
		internal void InitPage(Chart c, IxsaVexPropertySheet sheet) {
			chart = c;
			propSheet = sheet;
			// Raised before the first assignment because setting Value raises ValueChanged and
			// setting SelectedIndex raises SelectedIndexChanged; a handler can test this flag to
			// ignore those programmatic changes.
			initializingPage = true;

			// Each grid property is cast to decimal because NumericUpDown.Value is decimal; for
			// example a location X of 10 appears as 10 in the spinner.
			xLocationEdit.Value  = (decimal) chart.Grid.Location.X;
			yLocationEdit.Value  = (decimal) chart.Grid.Location.Y;
			widthEdit.Value = (decimal) chart.Grid.Size.Width;
			heightEdit.Value = (decimal) chart.Grid.Size.Height;

			marginLeft.Value = (decimal) chart.Grid.MarginAxisLeft;
			marginTop.Value = (decimal) chart.Grid.MarginAxisTop;
			marginRight.Value = (decimal) chart.Grid.MarginAxisRight;
			marginBottom.Value = (decimal) chart.Grid.MarginAxisBottom;

			highValue.Value = (decimal) chart.Grid.LimitLines.HighValue;
			lowValue.Value = (decimal) chart.Grid.LimitLines.LowValue;
			// Loads the mode drop-down with its four choices and selects the chart's current mode.
			FillLimitLineModeCombo(limitLineMode, chart.Grid.LimitLines.LimitLineMode);

			// Each axis gets the same sequence: scale and tick-mode drop-downs, then user minimum
			// and maximum, major tick count and interval, and minor ticks.
			FillScaleCombo(scaleY, chart.Grid.AxisY.AxisScale);
			FillTickModeCombo(tickModeY, chart.Grid.AxisY.TickMode);
			userMinY.Value = (decimal) chart.Grid.AxisY.MinAxisValueUser;
			userMaxY.Value = (decimal) chart.Grid.AxisY.MaxAxisValueUser;
			tickCountY.Value = (decimal) chart.Grid.AxisY.MajorTickCount;
			tickIntervalY.Value = (decimal) chart.Grid.AxisY.MajorTickInterval;
			minorTicksY.Value = (decimal) chart.Grid.AxisY.MinorTicks;

			FillScaleCombo(scaleX, chart.Grid.AxisX.AxisScale);
			FillTickModeCombo(tickModeX, chart.Grid.AxisX.TickMode);
			userMinX.Value = (decimal) chart.Grid.AxisX.MinAxisValueUser;
			userMaxX.Value = (decimal) chart.Grid.AxisX.MaxAxisValueUser;
			tickCountX.Value = (decimal) chart.Grid.AxisX.MajorTickCount;
			tickIntervalX.Value = (decimal) chart.Grid.AxisX.MajorTickInterval;
			minorTicksX.Value = (decimal) chart.Grid.AxisX.MinorTicks;

			FillScaleCombo(scaleXPrime, chart.Grid.AxisXPrime.AxisScale);
			FillTickModeCombo(tickModeXPrime, chart.Grid.AxisXPrime.TickMode);
			userMinXPrime.Value = (decimal) chart.Grid.AxisXPrime.MinAxisValueUser;
			userMaxXPrime.Value = (decimal) chart.Grid.AxisXPrime.MaxAxisValueUser;
			tickCountXPrime.Value = (decimal) chart.Grid.AxisXPrime.MajorTickCount;
			tickIntervalXPrime.Value = (decimal) chart.Grid.AxisXPrime.MajorTickInterval;
			minorTicksXPrime.Value = (decimal) chart.Grid.AxisXPrime.MinorTicks;

			FillScaleCombo(scaleYPrime, chart.Grid.AxisYPrime.AxisScale);
			FillTickModeCombo(tickModeYPrime, chart.Grid.AxisYPrime.TickMode);
			userMinYPrime.Value = (decimal) chart.Grid.AxisYPrime.MinAxisValueUser;
			userMaxYPrime.Value = (decimal) chart.Grid.AxisYPrime.MaxAxisValueUser;
			tickCountYPrime.Value = (decimal) chart.Grid.AxisYPrime.MajorTickCount;
			tickIntervalYPrime.Value = (decimal) chart.Grid.AxisYPrime.MajorTickInterval;
			minorTicksYPrime.Value = (decimal) chart.Grid.AxisYPrime.MinorTicks;

			FillScaleCombo(scale3DX, chart.Grid.Axis3DX.AxisScale);
			FillTickModeCombo(tickMode3DX, chart.Grid.Axis3DX.TickMode);
			userMin3DX.Value = (decimal) chart.Grid.Axis3DX.MinAxisValueUser;
			userMax3DX.Value = (decimal) chart.Grid.Axis3DX.MaxAxisValueUser;
			tickCount3DX.Value = (decimal) chart.Grid.Axis3DX.MajorTickCount;
			tickInterval3DX.Value = (decimal) chart.Grid.Axis3DX.MajorTickInterval;
			minorTicks3DX.Value = (decimal) chart.Grid.Axis3DX.MinorTicks;

			FillScaleCombo(scale3DY, chart.Grid.Axis3DY.AxisScale);
			FillTickModeCombo(tickMode3DY, chart.Grid.Axis3DY.TickMode);
			userMin3DY.Value = (decimal) chart.Grid.Axis3DY.MinAxisValueUser;
			userMax3DY.Value = (decimal) chart.Grid.Axis3DY.MaxAxisValueUser;
			tickCount3DY.Value = (decimal) chart.Grid.Axis3DY.MajorTickCount;
			tickInterval3DY.Value = (decimal) chart.Grid.Axis3DY.MajorTickInterval;
			minorTicks3DY.Value = (decimal) chart.Grid.Axis3DY.MinorTicks;

			FillScaleCombo(scale3DZ, chart.Grid.Axis3DZ.AxisScale);
			FillTickModeCombo(tickMode3DZ, chart.Grid.Axis3DZ.TickMode);
			userMin3DZ.Value = (decimal) chart.Grid.Axis3DZ.MinAxisValueUser;
			userMax3DZ.Value = (decimal) chart.Grid.Axis3DZ.MaxAxisValueUser;
			tickCount3DZ.Value = (decimal) chart.Grid.Axis3DZ.MajorTickCount;
			tickInterval3DZ.Value = (decimal) chart.Grid.Axis3DZ.MajorTickInterval;
			minorTicks3DZ.Value = (decimal) chart.Grid.Axis3DZ.MinorTicks;

			// The radial axis skips MajorTickCount and adds its axis position through the polar
			// position drop-down.
			FillScaleCombo(scaleRadial, chart.Grid.AxisRadial.AxisScale);
			FillTickModeCombo(tickModeRadial, chart.Grid.AxisRadial.TickMode);
			userMinRadial.Value = (decimal) chart.Grid.AxisRadial.MinAxisValueUser;
			userMaxRadial.Value = (decimal) chart.Grid.AxisRadial.MaxAxisValueUser;
			tickIntervalRadial.Value = (decimal) chart.Grid.AxisRadial.MajorTickInterval;
			minorTicksRadial.Value = (decimal) chart.Grid.AxisRadial.MinorTicks;
			FillPolarAxisPositionCombo(axisPosRadial, chart.Grid.AxisRadial.AxisPosition);

			FillScaleCombo(scaleAngular, chart.Grid.AxisAngular.AxisScale);
			FillTickModeCombo(tickModeAngular, chart.Grid.AxisAngular.TickMode);
			userMinAngular.Value = (decimal) chart.Grid.AxisAngular.MinAxisValueUser;
			userMaxAngular.Value = (decimal) chart.Grid.AxisAngular.MaxAxisValueUser;
			tickIntervalAngular.Value = (decimal) chart.Grid.AxisAngular.MajorTickInterval;
			minorTicksAngular.Value = (decimal) chart.Grid.AxisAngular.MinorTicks;
			// The angular axis feeds StartPosition, not AxisPosition, into the same polar position
			// drop-down used for the radial axis.
			FillPolarAxisPositionCombo(axisPosAngular, chart.Grid.AxisAngular.StartPosition);
			degPerRevAngular.Value = (decimal) chart.Grid.AxisAngular.DegreesPerRevolution;
			// Lowered only after the last control is filled, so change handlers see every value
			// from this fill as programmatic.
			initializingPage = false;
		}
		#region helper functions
		/// <summary>
		/// Appends the four LimitLineMode values in a fixed order, then selects the one matching
		/// initValue by its position. Because items are appended, the indices below hold only if
		/// the combo starts empty; a second call shows every choice twice but still selects from
		/// the first copy.
		/// </summary>
		internal void FillLimitLineModeCombo(ComboBox cb, LimitLineMode initValue) {
			cb.Items.Add(LimitLineMode.Both);
			cb.Items.Add(LimitLineMode.HighLine);
			cb.Items.Add(LimitLineMode.LowLine);
			cb.Items.Add(LimitLineMode.Off);
			// Maps the value to its position in the add order above, so reordering the Add calls
			// requires changing these indices too. A value matching no case leaves SelectedIndex
			// unchanged, which is -1 on an empty new combo.
			switch (initValue) {
				case LimitLineMode.Both :
					cb.SelectedIndex = 0; break;				
				case LimitLineMode.HighLine :
					cb.SelectedIndex = 1; break;				
				case LimitLineMode.LowLine :
					cb.SelectedIndex = 2; break;				
				case LimitLineMode.Off :
					cb.SelectedIndex = 3; break;				
			}					
		}


		/// <summary>
		/// Same pattern for AxisScaleType with three entries. For example, ZeroOrigin is added
		/// third, so it maps to index 2. The items are the enum values themselves, so SelectedItem
		/// can be cast back to AxisScaleType and the list shows each value's name.
		/// </summary>
		internal void FillScaleCombo(ComboBox cb, AxisScaleType initValue) {
			cb.Items.Add(AxisScaleType.BestFit);
			cb.Items.Add(AxisScaleType.UserDefined);
			cb.Items.Add(AxisScaleType.ZeroOrigin);
			switch (initValue) {
				case AxisScaleType.BestFit :
					cb.SelectedIndex = 0; break;				
				case AxisScaleType.UserDefined :
					cb.SelectedIndex = 1; break;				
				case AxisScaleType.ZeroOrigin :
					cb.SelectedIndex = 2; break;				
			}					
		}

		/// <summary>
		/// Same pattern for TickMode: Off, OnStartAtMinValue and OnStartAtZero land at indices 0, 1
		/// and 2. Any other TickMode value leaves the selection as it was.
		/// </summary>
		internal void FillTickModeCombo(ComboBox cb, TickMode initValue) {
			cb.Items.Add(TickMode.Off);
			cb.Items.Add(TickMode.OnStartAtMinValue);
			cb.Items.Add(TickMode.OnStartAtZero);
			switch (initValue) {
				case TickMode.Off :
					cb.SelectedIndex = 0; break;				
				case TickMode.OnStartAtMinValue :
					cb.SelectedIndex = 1; break;				
				case TickMode.OnStartAtZero :
					cb.SelectedIndex = 2; break;				
			}					
		}

		/// <summary>
		/// Same pattern for PolarAxisPositionType with four entries in the order Bottom, Left,
		/// Right, Top. InitPage uses it for both the radial axis position and the angular start
		/// position.
		/// </summary>
		internal void FillPolarAxisPositionCombo(ComboBox cb, PolarAxisPositionType initValue) {
			cb.Items.Add(PolarAxisPositionType.Bottom);
			cb.Items.Add(PolarAxisPositionType.Left);
			cb.Items.Add(PolarAxisPositionType.Right);
			cb.Items.Add(PolarAxisPositionType.Top);
			switch (initValue) {
				case PolarAxisPositionType.Bottom :
					cb.SelectedIndex = 0; break;				
				case PolarAxisPositionType.Left :
					cb.SelectedIndex = 1; break;				
				case PolarAxisPositionType.Right :
					cb.SelectedIndex = 2; break;				
				case PolarAxisPositionType.Top :
					cb.SelectedIndex = 3; break;				
			}					
		}
		#endregion helper functions
		/// <summary>
		/// Releases the components container only on an explicit dispose (disposing true). Then it
		/// always passes the call to TabPage, which disposes the child controls.
		/// </summary>
		protected override void Dispose( bool disposing ) {
			if( disposing ) {
				// The container is created only when non-control components exist, so the null
				// check guards the case where none were added.
				if (components != null) {
					components.Dispose();
				}
			}
			// Runs on both the disposing and the finalizer path so the base class can release its
			// own resources.
			base.Dispose( disposing );
		}
	}
}
