/*
 * Pushes edits from the axis property page's controls into the chart's grid and its axes, and
 * rebuilds the page's per-axis tabs. Each numeric or list editor has a ValueChanged or
 * SelectedIndexChanged handler that copies the control's value onto the matching Grid or axis
 * property, unless the shared initializingPage flag is set. Most numeric editors also have a Leave
 * handler that writes the value again with no flag check. Handlers for user minimum and maximum
 * bounds, polar positions and degrees per revolution call chart.RecalcLayout after the write.
 * UpdatePage raises initializingPage while it loads location and size from the grid, so those
 * loads are not echoed back through the handlers.
 */
#region Using directives

using System;
using System.Drawing;
using System.Windows.Forms;

#endregion

namespace SolvoTro.IxsaVex.Charting
{
	public partial class AxisPage : TabPage, IPropertyPage
	{
		#region Event Handlers

		/// <summary>
		/// Rebuilds the whole Point from both editors, so changing X keeps Y at the y editor's
		/// current value: x 40 and y 25 give Point(40, 25). The (int) casts drop any fraction
		/// toward zero, so 40.9 becomes 40.
		/// </summary>
		private void xLocationEdit_ValueChanged(object sender, EventArgs e)
		{
			// initializingPage is true while UpdatePage copies grid values into the editors;
			// returning here stops those programmatic edits from being written straight back to
			// the grid.
			if (!initializingPage)
				chart.Grid.Location = new Point((int)xLocationEdit.Value, (int)yLocationEdit.Value);
		}

		/// <summary>
		/// Builds the same Point as the X handler, so whichever editor changed, the grid ends up at
		/// the pair currently shown in both editors.
		/// </summary>
		private void yLocationEdit_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.Location = new Point((int)xLocationEdit.Value, (int)yLocationEdit.Value);
		}

		/// <summary>
		/// Builds the Size from both editors together, e.g. width 300 and height 200 give Size(300,
		/// 200); editing one dimension reassigns the other from its editor unchanged.
		/// </summary>
		private void widthEdit_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.Size = new Size((int)widthEdit.Value, (int)heightEdit.Value);		}

		/// <summary>
		/// Same Size as the width handler, so the two editors always reach the grid as a pair.
		/// </summary>
		private void heightEdit_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.Size = new Size((int)widthEdit.Value, (int)heightEdit.Value);
		}

		/// <summary>
		/// Leave handlers skip the initializingPage check and set the grid again to whatever the
		/// editor shows whenever focus moves away, even if the grid already holds that value.
		/// </summary>
		private void xLocationEdit_Leave(object sender, EventArgs e)
		{
			chart.Grid.Location = new Point((int)xLocationEdit.Value, (int)yLocationEdit.Value);
		}

		private void yLocationEdit_Leave(object sender, EventArgs e)
		{
			chart.Grid.Location = new Point((int)xLocationEdit.Value, (int)yLocationEdit.Value);
		}

		/// <summary>
		/// Same pairing as widthEdit_ValueChanged: both dimensions are read from the editors, not
		/// from the grid.
		/// </summary>
		private void widthEdit_Leave(object sender, EventArgs e)
		{
			chart.Grid.Size = new Size((int)widthEdit.Value, (int)heightEdit.Value);		
		}

		private void heightEdit_Leave(object sender, EventArgs e)
		{
			chart.Grid.Size = new Size((int)widthEdit.Value, (int)heightEdit.Value);
		}

		/// <summary>
		/// Margins are whole numbers: the cast truncates toward zero, so 7.6 is stored as 7.
		/// </summary>
		private void marginLeft_Leave(object sender, EventArgs e)
		{
			chart.Grid.MarginAxisLeft = (int)marginLeft.Value;		}

		/// <summary>
		/// Guarded like the other ValueChanged handlers, so loading the page does not write margins
		/// back.
		/// </summary>
		private void marginLeft_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.MarginAxisLeft = (int)marginLeft.Value;
		}

		private void marginRight_Leave(object sender, EventArgs e)
		{
			chart.Grid.MarginAxisRight = (int)marginRight.Value;		}

		private void marginRight_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.MarginAxisRight = (int)marginRight.Value;		}

		private void marginTop_Leave(object sender, EventArgs e)
		{
			chart.Grid.MarginAxisTop = (int)marginTop.Value;		}

		private void marginTop_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.MarginAxisTop = (int)marginTop.Value;		}

		/// <summary>
		/// The four margin editors each own one side and never touch the others, unlike the paired
		/// location and size editors.
		/// </summary>
		private void marginBottom_Leave(object sender, EventArgs e)
		{
			chart.Grid.MarginAxisBottom = (int)marginBottom.Value;		}

		private void marginBottom_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.MarginAxisBottom = (int)marginBottom.Value;		}

		/// <summary>
		/// The selected list entry itself is cast, so the list has to hold AxisScaleType values
		/// rather than display strings for the cast to succeed. The entry is read through
		/// Items[SelectedIndex], so an entry must be selected when the event fires.
		/// </summary>
		private void scaleY_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisY.AxisScale = (AxisScaleType)scaleY.Items[scaleY.SelectedIndex];		
		}

		/// <summary>
		/// Same rule as the scale list: each entry in tickModeY must be a TickMode value.
		/// </summary>
		private void tickModeY_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisY.TickMode = (TickMode)tickModeY.Items[tickModeY.SelectedIndex];		
		}

		/// <summary>
		/// The bound is written before RecalcLayout so that the recalculated layout sees the new
		/// maximum. The tick interval, count and minor tick handlers in this file write their
		/// values without calling RecalcLayout.
		/// </summary>
		private void userMaxY_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
			{
				chart.Grid.AxisY.MaxAxisValueUser = (double)userMaxY.Value;
				chart.RecalcLayout();
			}
		}

		/// <summary>
		/// Repeats the write and the layout recalculation with no flag check, so each time focus
		/// leaves this editor a full RecalcLayout runs.
		/// </summary>
		private void userMaxY_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisY.MaxAxisValueUser = (double)userMaxY.Value;
			chart.RecalcLayout();		}

		/// <summary>
		/// Minimum counterpart of userMaxY; the same order applies, write first, then recalculate.
		/// </summary>
		private void userMinY_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
			{
				chart.Grid.AxisY.MinAxisValueUser = (double)userMinY.Value;
				chart.RecalcLayout();
			}
		}

		private void userMinY_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisY.MinAxisValueUser = (double)userMinY.Value;
			chart.RecalcLayout();		}

		/// <summary>
		/// The interval is cast to double, so fractional steps such as 0.25 pass through unchanged,
		/// while the count and minor tick editors below are cast to int.
		/// </summary>
		private void tickIntervalY_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisY.MajorTickInterval = (double)tickIntervalY.Value;		}

		private void tickIntervalY_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisY.MajorTickInterval = (double)tickIntervalY.Value;		
		}

		/// <summary>
		/// The count is truncated to a whole number, e.g. 5.8 is stored as 5.
		/// </summary>
		private void tickCountY_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisY.MajorTickCount = (int)tickCountY.Value;		
		}

		private void tickCountY_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisY.MajorTickCount = (int)tickCountY.Value;		
		}

		/// <summary>
		/// The number of minor ticks is cast to int with the same truncation as the major tick
		/// count.
		/// </summary>
		private void minorTicksY_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisY.MinorTicks = (int)minorTicksY.Value;		
		}

		private void minorTicksY_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisY.MinorTicks = (int)minorTicksY.Value;		
		}

		/// <summary>
		/// Hands the grid's Background object to the dialog and shows it modally, owned by this
		/// page; the returned result is not examined here, and the handler returns only after the
		/// dialog closes.
		/// </summary>
		private void backgroundButton_Click(object sender, EventArgs e)
		{
			BackgroundDlg dlg = new BackgroundDlg(chart.Grid.Background);
			dlg.ShowDialog(this);
		}

		/// <summary>
		/// Each entry in the limitLineMode list must be a LimitLineMode value for this cast to
		/// succeed.
		/// </summary>
		private void limitLineMode_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.LimitLines.LimitLineMode = (LimitLineMode)limitLineMode.Items[limitLineMode.SelectedIndex];		
		}

		/// <summary>
		/// High and low limit values are written independently, and no relation between them is
		/// checked here, so a high value below the low one reaches LimitLines as entered.
		/// </summary>
		private void highValue_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.LimitLines.HighValue = (double)highValue.Value;		
		}

		private void lowValue_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.LimitLines.LowValue = (double)lowValue.Value;		
		}

		/// <summary>
		/// Leave writes the high limit with no flag check, as the other Leave handlers do for their
		/// values.
		/// </summary>
		private void highValue_Leave(object sender, EventArgs e)
		{
			chart.Grid.LimitLines.HighValue = (double)highValue.Value;		
		}

		private void lowValue_Leave(object sender, EventArgs e)
		{
			chart.Grid.LimitLines.LowValue = (double)lowValue.Value;		
		}

		/// <summary>
		/// The X, X prime, Y prime, 3D and polar groups from here on follow the Y-axis pattern
		/// above, each bound to its own axis object on chart.Grid and its own set of editors.
		/// </summary>
		private void scaleX_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisX.AxisScale = (AxisScaleType)scaleX.Items[scaleX.SelectedIndex];		
		}

		private void tickModeX_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisX.TickMode = (TickMode)tickModeX.Items[tickModeX.SelectedIndex];		
		}

		/// <summary>
		/// X-axis maximum: set the bound, then recalculate the layout, in the same order as the Y
		/// axis.
		/// </summary>
		private void userMaxX_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
			{
				chart.Grid.AxisX.MaxAxisValueUser = (double)userMaxX.Value;
				chart.RecalcLayout();
			}
		}

		private void userMaxX_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisX.MaxAxisValueUser = (double)userMaxX.Value;
			chart.RecalcLayout();		
		}

		/// <summary>
		/// X-axis minimum; recalculation again follows the write so the layout uses the new lower
		/// bound.
		/// </summary>
		private void userMinX_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
			{
				chart.Grid.AxisX.MinAxisValueUser = (double)userMinX.Value;
				chart.RecalcLayout();
			}
		}

		private void userMinX_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisX.MinAxisValueUser = (double)userMinX.Value;
			chart.RecalcLayout();		
		}

		private void tickIntervalX_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisX.MajorTickInterval = (double)tickIntervalX.Value;		
		}

		private void tickIntervalX_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisX.MajorTickInterval = (double)tickIntervalX.Value;		
		}

		private void tickCountX_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisX.MajorTickCount = (int)tickCountX.Value;		
		}

		private void tickCountX_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisX.MajorTickCount = (int)tickCountX.Value;		
		}

		private void minorTicksX_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisX.MinorTicks = (int)minorTicksX.Value;		
		}

		private void minorTicksX_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisX.MinorTicks = (int)minorTicksX.Value;		
		}

		/// <summary>
		/// Secondary X axis (AxisXPrime); the list entries must be AxisScaleType values.
		/// </summary>
		private void scaleXPrime_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisXPrime.AxisScale = (AxisScaleType)scaleXPrime.Items[scaleXPrime.SelectedIndex];		
		}

		private void tickModeXPrime_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisXPrime.TickMode = (TickMode)tickModeXPrime.Items[tickModeXPrime.SelectedIndex];		
		}

		/// <summary>
		/// Bound changes on AxisXPrime recalculate the layout just as they do on the primary axes.
		/// </summary>
		private void userMaxXPrime_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
			{
				chart.Grid.AxisXPrime.MaxAxisValueUser = (double)userMaxXPrime.Value;
				chart.RecalcLayout();
			}
		}

		private void userMaxXPrime_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisXPrime.MaxAxisValueUser = (double)userMaxXPrime.Value;
			chart.RecalcLayout();
		}

		private void userMinXPrime_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
			{
				chart.Grid.AxisXPrime.MinAxisValueUser = (double)userMinXPrime.Value;
				chart.RecalcLayout();
			}
		}

		private void userMinXPrime_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisXPrime.MinAxisValueUser = (double)userMinXPrime.Value;
			chart.RecalcLayout();		
		}

		private void tickIntervalXPrime_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisXPrime.MajorTickInterval = (double)tickIntervalXPrime.Value;		
		}

		private void tickIntervalXPrime_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisXPrime.MajorTickInterval = (double)tickIntervalXPrime.Value;		
		}

		private void tickCountXPrime_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisXPrime.MajorTickCount = (int)tickCountXPrime.Value;		
		}

		private void tickCountXPrime_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisXPrime.MajorTickCount = (int)tickCountXPrime.Value;		
		}

		private void minorTicksXPrime_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisXPrime.MinorTicks = (int)minorTicksXPrime.Value;		
		}

		private void minorTicksXPrime_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisXPrime.MinorTicks = (int)minorTicksXPrime.Value;		
		}

		/// <summary>
		/// Secondary Y axis (AxisYPrime), same handler pattern as AxisY.
		/// </summary>
		private void scaleYPrime_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisYPrime.AxisScale = (AxisScaleType)scaleYPrime.Items[scaleYPrime.SelectedIndex];		
		}

		private void tickModeYPrime_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisYPrime.TickMode = (TickMode)tickModeYPrime.Items[tickModeYPrime.SelectedIndex];		
		}

		/// <summary>
		/// Maximum for AxisYPrime, written before RecalcLayout.
		/// </summary>
		private void userMaxYPrime_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
			{
				chart.Grid.AxisYPrime.MaxAxisValueUser = (double)userMaxYPrime.Value;
				chart.RecalcLayout();
			}
		}

		private void userMaxYPrime_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisYPrime.MaxAxisValueUser = (double)userMaxYPrime.Value;
			chart.RecalcLayout();
		}

		private void userMinYPrime_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
			{
				chart.Grid.AxisYPrime.MinAxisValueUser = (double)userMinYPrime.Value;
				chart.RecalcLayout();
			}
		}

		private void userMinYPrime_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisYPrime.MinAxisValueUser = (double)userMinYPrime.Value;
			chart.RecalcLayout();		
		}

		private void tickIntervalYPrime_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisYPrime.MajorTickInterval = (double)tickIntervalYPrime.Value;		
		}

		private void tickIntervalYPrime_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisYPrime.MajorTickInterval = (double)tickIntervalYPrime.Value;		
		}

		private void tickCountYPrime_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisYPrime.MajorTickCount = (int)tickCountYPrime.Value;		
		}

		private void tickCountYPrime_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisYPrime.MajorTickCount = (int)tickCountYPrime.Value;		
		}

		private void minorTicksYPrime_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisYPrime.MinorTicks = (int)minorTicksYPrime.Value;		}

		private void minorTicksYPrime_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisYPrime.MinorTicks = (int)minorTicksYPrime.Value;		
		}

		/// <summary>
		/// First of the three 3D axes; Axis3DX, Axis3DY and Axis3DZ each have the full set of
		/// scale, tick mode, bound, interval, count and minor tick handlers.
		/// </summary>
		private void scale3DX_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.Axis3DX.AxisScale = (AxisScaleType)scale3DX.Items[scale3DX.SelectedIndex];		}

		private void tickMode3DX_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.Axis3DX.TickMode = (TickMode)tickMode3DX.Items[tickMode3DX.SelectedIndex];		}

		/// <summary>
		/// Maximum for Axis3DX, written before RecalcLayout.
		/// </summary>
		private void userMax3DX_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
			{
				chart.Grid.Axis3DX.MaxAxisValueUser = (double)userMax3DX.Value;
				chart.RecalcLayout();
			}
		}

		private void userMax3DX_Leave(object sender, EventArgs e)
		{
			chart.Grid.Axis3DX.MaxAxisValueUser = (double)userMax3DX.Value;
			chart.RecalcLayout();		}

		private void userMin3DX_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
			{
				chart.Grid.Axis3DX.MinAxisValueUser = (double)userMin3DX.Value;
				chart.RecalcLayout();
			}
		}

		private void userMin3DX_Leave(object sender, EventArgs e)
		{
			chart.Grid.Axis3DX.MinAxisValueUser = (double)userMin3DX.Value;
			chart.RecalcLayout();		}

		private void tickInterval3DX_Leave(object sender, EventArgs e)
		{
			chart.Grid.Axis3DX.MajorTickInterval = (double)tickInterval3DX.Value;		}

		private void tickInterval3DX_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.Axis3DX.MajorTickInterval = (double)tickInterval3DX.Value;		}

		private void tickCount3DX_Leave(object sender, EventArgs e)
		{
			chart.Grid.Axis3DX.MajorTickCount = (int)tickCount3DX.Value;		}

		private void tickCount3DX_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.Axis3DX.MajorTickCount = (int)tickCount3DX.Value;		}

		private void minorTicks3DX_Leave(object sender, EventArgs e)
		{
			chart.Grid.Axis3DX.MinorTicks = (int)minorTicks3DX.Value;		}

		private void minorTicks3DX_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.Axis3DX.MinorTicks = (int)minorTicks3DX.Value;		}

		/// <summary>
		/// 3D Y axis group, bound to Axis3DY.
		/// </summary>
		private void scale3DY_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.Axis3DY.AxisScale = (AxisScaleType)scale3DY.Items[scale3DY.SelectedIndex];		}

		private void tickMode3DY_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.Axis3DY.TickMode = (TickMode)tickMode3DY.Items[tickMode3DY.SelectedIndex];		}

		private void userMax3DY_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
			{
				chart.Grid.Axis3DY.MaxAxisValueUser = (double)userMax3DY.Value;
				chart.RecalcLayout();
			}
		}

		private void userMax3DY_Leave(object sender, EventArgs e)
		{
			chart.Grid.Axis3DY.MaxAxisValueUser = (double)userMax3DY.Value;
			chart.RecalcLayout();		}

		private void userMin3DY_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
			{
				chart.Grid.Axis3DY.MinAxisValueUser = (double)userMin3DY.Value;
				chart.RecalcLayout();
			}
		}

		private void userMin3DY_Leave(object sender, EventArgs e)
		{
			chart.Grid.Axis3DY.MinAxisValueUser = (double)userMin3DY.Value;
			chart.RecalcLayout();		}

		private void tickInterval3DY_Leave(object sender, EventArgs e)
		{
			chart.Grid.Axis3DY.MajorTickInterval = (double)tickInterval3DY.Value;		}

		private void tickInterval3DY_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.Axis3DY.MajorTickInterval = (double)tickInterval3DY.Value;		}

		private void tickCount3DY_Leave(object sender, EventArgs e)
		{
			chart.Grid.Axis3DY.MajorTickCount = (int)tickCount3DY.Value;		}

		private void tickCount3DY_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.Axis3DY.MajorTickCount = (int)tickCount3DY.Value;		}

		private void minorTicks3DY_Leave(object sender, EventArgs e)
		{
			chart.Grid.Axis3DY.MinorTicks = (int)minorTicks3DY.Value;		}

		private void minorTicks3DY_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.Axis3DY.MinorTicks = (int)minorTicks3DY.Value;		}

		/// <summary>
		/// 3D Z axis group, bound to Axis3DZ.
		/// </summary>
		private void scale3DZ_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.Axis3DZ.AxisScale = (AxisScaleType)scale3DZ.Items[scale3DZ.SelectedIndex];		}

		private void tickMode3DZ_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.Axis3DZ.TickMode = (TickMode)tickMode3DZ.Items[tickMode3DZ.SelectedIndex];		}

		private void userMax3DZ_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
			{
				chart.Grid.Axis3DZ.MaxAxisValueUser = (double)userMax3DZ.Value;
				chart.RecalcLayout();
			}
		}

		private void userMax3DZ_Leave(object sender, EventArgs e)
		{
			chart.Grid.Axis3DZ.MaxAxisValueUser = (double)userMax3DZ.Value;
			chart.RecalcLayout();		}

		private void userMin3DZ_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
			{
				chart.Grid.Axis3DZ.MinAxisValueUser = (double)userMin3DZ.Value;
				chart.RecalcLayout();
			}
		}

		private void userMin3DZ_Leave(object sender, EventArgs e)
		{
			chart.Grid.Axis3DZ.MinAxisValueUser = (double)userMin3DZ.Value;
			chart.RecalcLayout();		}

		private void tickInterval3DZ_Leave(object sender, EventArgs e)
		{
			chart.Grid.Axis3DZ.MajorTickInterval = (double)tickInterval3DZ.Value;		}

		private void tickInterval3DZ_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.Axis3DZ.MajorTickInterval = (double)tickInterval3DZ.Value;		}

		private void tickCount3DZ_Leave(object sender, EventArgs e)
		{
			chart.Grid.Axis3DZ.MajorTickCount = (int)tickCount3DZ.Value;		}

		private void tickCount3DZ_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.Axis3DZ.MajorTickCount = (int)tickCount3DZ.Value;		}

		private void minorTicks3DZ_Leave(object sender, EventArgs e)
		{
			chart.Grid.Axis3DZ.MinorTicks = (int)minorTicks3DZ.Value;
		}

		private void minorTicks3DZ_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.Axis3DZ.MinorTicks = (int)minorTicks3DZ.Value;		}

		/// <summary>
		/// The radial axis has scale, tick mode, bound, interval, minor tick and position handlers;
		/// unlike the Cartesian and 3D axes, it has no major tick count handler in this file.
		/// </summary>
		private void scaleRadial_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisRadial.AxisScale = (AxisScaleType)scaleRadial.Items[scaleRadial.SelectedIndex];		}

		private void tickModeRadial_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisRadial.TickMode = (TickMode)tickModeRadial.Items[tickModeRadial.SelectedIndex];		}

		private void userMaxRadial_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
			{
				chart.Grid.AxisRadial.MaxAxisValueUser = (double)userMaxRadial.Value;
				chart.RecalcLayout();
			}
		}

		private void userMaxRadial_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisRadial.MaxAxisValueUser = (double)userMaxRadial.Value;
			chart.RecalcLayout();
		}

		private void userMinRadial_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
			{
				chart.Grid.AxisRadial.MinAxisValueUser = (double)userMinRadial.Value;
				chart.RecalcLayout();
			}		}

		private void userMinRadial_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisRadial.MinAxisValueUser = (double)userMinRadial.Value;
			chart.RecalcLayout();
		}

		private void tickIntervalRadial_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisRadial.MajorTickInterval = (double)tickIntervalRadial.Value;		}

		private void tickIntervalRadial_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisRadial.MajorTickInterval = (double)tickIntervalRadial.Value;		}

		private void minorTicksRadial_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisRadial.MinorTicks = (int)minorTicksRadial.Value;		}

		private void minorTicksRadial_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisRadial.MinorTicks = (int)minorTicksRadial.Value;		}

		/// <summary>
		/// The selected PolarAxisPositionType goes to AxisPosition and is followed by RecalcLayout;
		/// entries in axisPosRadial must be values of that type for the cast to succeed.
		/// </summary>
		private void axisPosRadial_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
			{
				chart.Grid.AxisRadial.AxisPosition = (PolarAxisPositionType)axisPosRadial.Items[axisPosRadial.SelectedIndex];
				chart.RecalcLayout();
			}

		}

		/// <summary>
		/// The angular axis uses the same scale and tick mode handler pattern as the radial axis.
		/// </summary>
		private void scaleAngular_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisAngular.AxisScale = (AxisScaleType)scaleAngular.Items[scaleAngular.SelectedIndex];		}

		private void tickModeAngular_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisAngular.TickMode = (TickMode)tickModeAngular.Items[tickModeAngular.SelectedIndex];		}

		private void userMaxAngular_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
			{
				chart.Grid.AxisAngular.MaxAxisValueUser = (double)userMaxAngular.Value;
				chart.RecalcLayout();
			}
		}

		private void userMaxAngular_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisAngular.MaxAxisValueUser = (double)userMaxAngular.Value;
			chart.RecalcLayout();		
		}

		private void userMinAngular_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
			{
				chart.Grid.AxisAngular.MinAxisValueUser = (double)userMinAngular.Value;
				chart.RecalcLayout();
			}
		}

		private void userMinAngular_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisAngular.MinAxisValueUser = (double)userMinAngular.Value;
			chart.RecalcLayout();		
		}

		private void tickIntervalAngular_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisAngular.MajorTickInterval = (double)tickIntervalAngular.Value;		
		}

		private void tickIntervalAngular_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisAngular.MajorTickInterval = (double)tickIntervalAngular.Value;		
		}

		private void minorTicksAngular_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisAngular.MinorTicks = (int)minorTicksAngular.Value;		
		}

		private void minorTicksAngular_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
				chart.Grid.AxisAngular.MinorTicks = (int)minorTicksAngular.Value;		
		}

		/// <summary>
		/// The selection is written to StartPosition, not AxisPosition as on the radial axis, using
		/// the same PolarAxisPositionType entries, and the layout is recalculated afterwards.
		/// </summary>
		private void axisPosAngular_SelectedIndexChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
			{
				chart.Grid.AxisAngular.StartPosition = (PolarAxisPositionType)axisPosAngular.Items[axisPosAngular.SelectedIndex];
				chart.RecalcLayout();
			}
		}

		/// <summary>
		/// The value is narrowed to float, so 360 stays exactly 360 while a value with more digits
		/// than a float holds is rounded; RecalcLayout follows because the property is set on the
		/// angular axis.
		/// </summary>
		private void degPerRevAngular_ValueChanged(object sender, EventArgs e)
		{
			if (!initializingPage)
			{
				chart.Grid.AxisAngular.DegreesPerRevolution = (float)degPerRevAngular.Value;
				chart.RecalcLayout();
			}
		}

		private void degPerRevAngular_Leave(object sender, EventArgs e)
		{
			chart.Grid.AxisAngular.DegreesPerRevolution = (float)degPerRevAngular.Value;
			chart.RecalcLayout();		
		}

		/// <summary>
		/// Despite the handler's name, the test reads tabControl1.Visible, so the tabs are rebuilt
		/// only while the inner tab control is shown. The collection is cleared first, then one tab
		/// is added per active axis in a fixed order: X, Y, X prime, Y prime, 3D X, 3D Y, 3D Z,
		/// angle, radius. For example, with only X and Y active, two tabs remain.
		/// </summary>
		private void AxisPage_VisibleChanged(object sender, System.EventArgs e)
		{
			if (tabControl1.Visible)
			{
				// Clearing only removes the pages from the collection; the page fields still hold
				// them, so later calls can add them back.
				tabControl1.TabPages.Clear();
				// GetAxisMap is indexed by AxisTypes and the entry is cast to AxisBase; the map is
				// fetched again for each of the nine checks, and each entry must be an AxisBase
				// for its cast to succeed.
				if (((AxisBase)chart.Grid.GetAxisMap()[AxisTypes.X]).IsActive)
					tabControl1.TabPages.Add(tabPageXAxis);
				if (((AxisBase)chart.Grid.GetAxisMap()[AxisTypes.Y]).IsActive)
					tabControl1.TabPages.Add(tabPageYAxis);
				if (((AxisBase)chart.Grid.GetAxisMap()[AxisTypes.XPrime]).IsActive)
					tabControl1.TabPages.Add(tabPageXPrimeAxis);
				if (((AxisBase)chart.Grid.GetAxisMap()[AxisTypes.YPrime]).IsActive)
					tabControl1.TabPages.Add(tabPageYPrimeAxis);
				if (((AxisBase)chart.Grid.GetAxisMap()[AxisTypes.X3D]).IsActive)
					tabControl1.TabPages.Add(tabPage3DXAxis);
				if (((AxisBase)chart.Grid.GetAxisMap()[AxisTypes.Y3D]).IsActive)
					tabControl1.TabPages.Add(tabPage3DYAxis);
				if (((AxisBase)chart.Grid.GetAxisMap()[AxisTypes.Z3D]).IsActive)
					tabControl1.TabPages.Add(tabPage3DZAxis);
				if (((AxisBase)chart.Grid.GetAxisMap()[AxisTypes.Angle]).IsActive)
					tabControl1.TabPages.Add(tabPageAngularAxis);
				if (((AxisBase)chart.Grid.GetAxisMap()[AxisTypes.Radius]).IsActive)
					tabControl1.TabPages.Add(tabPageRadialAxis);
			}
		}

		#endregion

		#region Public Methods

		/// <summary>
		/// Loads only grid location and size into their editors; this method does not write the
		/// margin, axis or limit line editors.
		/// </summary>
		public void UpdatePage()
		{
			// Raised before the first write so that each ValueChanged event fired by these
			// assignments returns without touching the grid. If an assignment throws, the flag
			// stays true and every guarded handler stays silent until UpdatePage next completes;
			// the Leave handlers still write.
			initializingPage = true;
			xLocationEdit.Value = chart.Grid.Location.X;
			yLocationEdit.Value = chart.Grid.Location.Y;
			// Because the guard is up, the intermediate pair that widthEdit_ValueChanged would
			// build here, new width with old height, is never written back to the grid.
			widthEdit.Value = chart.Grid.Size.Width;
			heightEdit.Value = chart.Grid.Size.Height;
			// Cleared last so that edits the user makes after this point reach the grid again.
			initializingPage = false;
		}

		#endregion
	}
}
