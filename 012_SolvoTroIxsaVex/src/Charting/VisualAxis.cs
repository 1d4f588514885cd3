using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	#region Radial Axis

	/// <summary>
	/// Visual that renders a radial axis.
	/// </summary>
	public class AxisVisual2DRadial : AxisVisualBase
	{
		internal System.Drawing.RectangleF hitTestRect = new RectangleF(0,0,0,0);
		internal PointF startPoint = new PointF(0,0);
		internal PointF endPoint = new PointF(0,0);
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="axis">Reference to the <see cref="AxisBase"/> object that logically represents the axis.</param>
		/// <param name="startPoint">Starting point of axis</param>
		/// <param name="endPoint">Ending point of axis</param>
		/// <param name="rectHitTest">Hittest rectangle of axis</param>
		public AxisVisual2DRadial(AxisBase axis,PointF startPoint, PointF endPoint,RectangleF rectHitTest) : base(axis)
		{
			this.startPoint = startPoint;
			this.endPoint = endPoint;
			this.hitTestRect = rectHitTest;
		}

		/// <summary>
		/// Renders the axis.
		/// </summary>
		public override void Paint(PaintEventArgs e)
		{
			// Any exception from painting is swallowed here, so a failing axis leaves the rest of
			// the chart to draw and simply shows nothing more of itself.
			try
			{
				System.Drawing.Graphics g = e.Graphics;
				//call base to draw title
				base.Paint(e);

				// The pen is disposed when this block ends, so DrawTickMarks gets it only while
				// the block is running and must not keep it.
				using (System.Drawing.Pen penAxis = new System.Drawing.Pen(axis.Color,axis.LineWidth))
				{
					// Draw the axis
					g.DrawLine(penAxis,startPoint,endPoint);

					// Draw the major tick marks for the axis
					if (TickMode.OnStartAtMinValue == ((AxisRadial)axis).TickMode ||
						TickMode.OnNearestInterval == ((AxisRadial)axis).TickMode)
					{
						DrawTickMarks(e,penAxis);
					}
				}
			}
			catch (Exception ex)
			{
			}

		} // Paint()

		/// <summary>
		/// Draws the tick marks for the axis.
		/// </summary>
		/// <param name="e">Paint arguments.</param>
		/// <param name="pen">Pen to use for drawing.</param>
		protected void DrawTickMarks(PaintEventArgs e, Pen pen)
		{
			try
			{
				System.Drawing.Graphics g = e.Graphics;

				// Get some commonly used values
				double tickInterval = ((AxisRadial)axis).MajorTickInterval;
				// A zero interval would never move curValue forward in the loop below, so there is
				// nothing to draw and the method returns.
				if (0 == tickInterval)
					return;

				double activeMinValue = ((AxisRadial)axis).GetActiveMinValue();
				double activeMaxValue = ((AxisRadial)axis).GetActiveMaxValue();
				TickDrawStyle axisTickDrawStyle = ((AxisRadial)axis).TickDrawStyle;
				int minorTicks = ((AxisRadial)axis).MinorTicks;
				float tickSize = ((AxisRadial)axis).TickSize;
				bool bAxisHorizontal = ((AxisRadial)axis).IsAxisHorizontal();
				PolarAxisPositionType axisPosition = ((AxisRadial)axis).AxisPosition;

				// Minor tick size and interval
				float minorTickIntervalSpan = 0;
				float halfTickSize = tickSize / 2;

				// Determine the starting point to draw the tick mark
				double curValue = 0;
				if (TickMode.OnStartAtMinValue == ((AxisRadial)axis).TickMode)
				{
					// Start drawing at minimum value
					curValue = activeMinValue;
				}
				else
				{
					// Start drawing nearest to interval defined
					double modInterval = Math.IEEERemainder(activeMinValue, tickInterval);
					if (0 == modInterval)
					{
						// We are exactly on some tick interval
						curValue = activeMinValue;
					}
					else
					{
						// We are not exactly on some tick interval, so
						// move marker to first interval found after minimum
						curValue = activeMinValue - (float)modInterval;

						// Check if we are off the axis
						if (curValue > activeMinValue)
						{
							// Move back one interval, Take us back on the axis
							curValue -= tickInterval;
						}
					}// Find nearest tick interval
				} // Determine the starting point

				// Determine minor tick interval
				if (minorTicks != 0)
					minorTickIntervalSpan = ((AxisRadial)axis).GetTickIntervalSpan() / (minorTicks+1);

				PointF pt1 = new PointF(0,0);
				PointF pt2 = new PointF(0,0);
				PointF labelPt = new PointF(0,0);

				// Loop thru each major tickmark
				PointF curPoint;
				float minVisibleExtent = ((AxisRadial)axis).GetMinWorldExtent();
				float maxVisibleExtent = ((AxisRadial)axis).GetMaxWorldExtent();

				// The start can lie one interval below the minimum. That pass draws no major tick,
				// but its minor ticks can still fall on the axis and are kept by the extent check.
				while (curValue <= activeMaxValue)
				{
					curPoint = ((AxisRadial)axis).TransformToPoint(curValue);
		
					// Draw the major tickmark, if we are on or after the beginning of the axis
					if (curValue >= activeMinValue)
					{
						if (bAxisHorizontal)
						{
							// Calculate the major tick
							pt1.X = curPoint.X;
							pt2.X = curPoint.X;
							
							// On a horizontal axis the inside style reaches up (smaller Y) and the
							// outside style reaches down. On a vertical axis the outside style
							// goes left and the inside style goes right.
							if (TickDrawStyle.InsideAxis == axisTickDrawStyle ||
								TickDrawStyle.Both == axisTickDrawStyle)
							{
								pt1.Y = startPoint.Y - tickSize;
							}
							else
							{
								pt1.Y = startPoint.Y;
							}

							if (TickDrawStyle.OutsideAxis == axisTickDrawStyle ||
								TickDrawStyle.Both == axisTickDrawStyle)
							{
								pt2.Y = startPoint.Y + tickSize;
							}
							else
							{
								pt2.Y = startPoint.Y;
							}
							labelPt.X = curPoint.X;
							// The label sits below the outer end of the tick, LabelOffset pixels
							// away.
							labelPt.Y = pt2.Y+axis.LabelOffset;

						} // Axis is on the X
						else
						{
							// Calculate the major tick mark
							pt1.Y = curPoint.Y;
							pt2.Y = curPoint.Y;

							if (TickDrawStyle.OutsideAxis == axisTickDrawStyle ||
								TickDrawStyle.Both == axisTickDrawStyle)
							{
								pt1.X = startPoint.X - tickSize;
							}
							else
							{
								pt1.X = startPoint.X;
							}
							if (TickDrawStyle.InsideAxis == axisTickDrawStyle ||
								TickDrawStyle.Both == axisTickDrawStyle)
							{
								pt2.X = startPoint.X + tickSize;
							}
							else
							{
								pt2.X = startPoint.X;
							}

							labelPt.Y = curPoint.Y;
							labelPt.X = pt1.X - axis.LabelOffset;

						} // Axis is on the Y axis

						// Draw the major tick line above
						g.DrawLine(pen, pt1, pt2);


						// Display tick mark label
						PolarAxisPositionType posType = axisPosition;
						// This sets the alignment on the axis's shared LabelProperties, so the
						// change stays in place after painting ends.
						switch (posType)
						{
							case PolarAxisPositionType.Left:
							case PolarAxisPositionType.Right:
								axis.LabelProperties.HorizontalAlignment = StringAlignment.Center;
								axis.LabelProperties.VerticalAlignment = StringAlignment.Near;
								break;

							case PolarAxisPositionType.Top:
							case PolarAxisPositionType.Bottom:
								axis.LabelProperties.HorizontalAlignment = StringAlignment.Far;
								axis.LabelProperties.VerticalAlignment = StringAlignment.Center;
								break;
						}

						// Get the axis label
						string itemLabel;
						itemLabel = ((AxisRadial)axis).GetLabel(curValue);

						// Draw the axis label
						axis.LabelProperties.DrawString(e, itemLabel, labelPt);


					} // Draw the major tickmark

					// Draw the minor tickmark
					for (int minorTickCounter=1; minorTickCounter <= minorTicks; minorTickCounter++)
					{
						if (bAxisHorizontal)
						{
							// Calculate the minor tickmark
							pt1.X = curPoint.X + (minorTickIntervalSpan * minorTickCounter);
							pt2.X = pt1.X;

							// Draw the minor tick line above
							// Draw this minor tickmark, if we are on or after the beginning of the axis
							if (pt1.X >= minVisibleExtent && pt1.X <= maxVisibleExtent)
							{
								if (TickDrawStyle.InsideAxis == axisTickDrawStyle ||
									TickDrawStyle.Both == axisTickDrawStyle)
								{
									pt1.Y = startPoint.Y - halfTickSize;
								}
								else
								{
									pt1.Y = startPoint.Y;
								}

								if (TickDrawStyle.OutsideAxis == axisTickDrawStyle ||
									TickDrawStyle.Both == axisTickDrawStyle)
								{
									pt2.Y = startPoint.Y + halfTickSize;
								}
								else
								{
									pt2.Y = startPoint.Y;
								}

								g.DrawLine(pen, pt1, pt2);

							} // On or after the beginning of the axis
						} // Axis is on the X
						else
						{
                            
							// Calculate the minor tickmark
							pt1.Y = curPoint.Y - (minorTickIntervalSpan * minorTickCounter);
							pt2.Y = pt1.Y;

							// Draw the minor tick line above
							// Draw this minor tickmark, if we are on or after the beginning of the axis
							if (pt1.Y >= minVisibleExtent && pt1.Y <= maxVisibleExtent)
							{
								if (TickDrawStyle.OutsideAxis == axisTickDrawStyle ||
									TickDrawStyle.Both == axisTickDrawStyle)
								{
									pt1.X = startPoint.X - halfTickSize;
								}
								else
								{
									pt1.X = startPoint.X;
								}
								if (TickDrawStyle.InsideAxis == axisTickDrawStyle ||
									TickDrawStyle.Both == axisTickDrawStyle)
								{
									pt2.X = startPoint.X + halfTickSize;
								}
								else
								{
									pt2.X = startPoint.X;
								}

								g.DrawLine(pen, pt1, pt2);

							} // On or after the beginning of the axis
						} // Axis is on the Y axis

					} // Draw minor tickmark

					// The loop ends on the first value above activeMaxValue, so the maximum gets a
					// tick only when it lands exactly on the interval.
					curValue += tickInterval;

				} // While not done

			}
			catch (Exception ex)
			{
			}

		}


	} // class AxisVisual2DRadial
	#endregion

	#region Begin class AxisVisual
	/// <summary>
	/// Visual that renders a Linear axis.
	/// </summary>
	public class AxisVisualLinear : AxisVisualBase
	{
		internal RectangleF hitTestRect = new RectangleF(0,0,0,0);
		internal PointF startPoint = new PointF(0,0);
		internal PointF endPoint = new PointF(0,0);
		internal PointF originLineStartPoint = new PointF(0,0);
		internal PointF originLineEndPoint = new PointF(0,0);
		/// <summary>
		/// DisplayOriginLine sets this flag to true. No code in this class sets it back to false.
		/// </summary>
		internal bool originLineOn = false;

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="axis">Reference to the <see cref="AxisBase"/> object that logically represents the axis.</param>
		/// <param name="startPoint">Starting point of axis</param>
		/// <param name="endPoint">Ending point of axis</param>
		/// <param name="rectHitTest">Hittest rectangle of axis</param>
		public AxisVisualLinear(AxisBase axis,PointF startPoint, PointF endPoint,RectangleF rectHitTest) : base(axis)
		{
			this.startPoint = startPoint;
			this.endPoint = endPoint;
			this.hitTestRect = rectHitTest;
		}

		/// <summary>
		/// Draws the origin line in the specified area when callled.
		/// </summary>
		/// <param name="startPoint">Start point to draw the line from.</param>
		/// <param name="endPoint">End point of line.</param>
		public void DisplayOriginLine(PointF startPoint,PointF endPoint)
		{
			this.originLineOn = true;
			this.originLineStartPoint = startPoint;
			this.originLineEndPoint = endPoint;
		} // DisplayOriginLine()

		/// <summary>
		/// Renders the axis.
		/// </summary>
		public override void Paint(PaintEventArgs e)
		{
			try
			{
				Graphics g = e.Graphics;
				//call base to draw title
				base.Paint(e);

				using (Pen penAxis = new Pen(axis.Color,axis.LineWidth))
				{
					// Disable antialiasing for the line pens
					SmoothingMode lastSmoothingMode = g.SmoothingMode;
					g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;

					// Draw the axis
					g.DrawLine(penAxis,startPoint,endPoint);

					// Draw the origin line if it is being displayed
					if (this.originLineOn)
						((Axis2DLinear)axis).OriginLine.PaintLine(e,originLineStartPoint,originLineEndPoint);

					// Draw the major tick marks for the axis
					if (TickMode.OnStartAtMinValue == ((Axis2DLinear)axis).TickMode ||
						TickMode.OnNearestInterval == ((Axis2DLinear)axis).TickMode)
					{
						DrawTickMarks(e,penAxis);
					}

					g.SmoothingMode = lastSmoothingMode;
				}
			}
			catch (Exception ex)
			{
			}

		} // Paint()

		/// <summary>
		/// Draws the tick marks for the axis.
		/// </summary>
		/// <param name="e">Paint arguments.</param>
		/// <param name="pen">Pen to use for drawing.</param>
		protected void DrawTickMarks(PaintEventArgs e, Pen pen)
		{
			Graphics g = e.Graphics;

			// Get some commonly used values
			double activeMinValue = ((Axis2DLinear)axis).GetActiveMinValue();
			double activeMaxValue = ((Axis2DLinear)axis).GetActiveMaxValue();
			TickDrawStyle axisTickDrawStyle = ((Axis2DLinear)axis).TickDrawStyle;
			int totalMinorTicks = ((Axis2DLinear)axis).MinorTicks;
			float minorTickInterval = 0;
			bool bAxisHorizontal = ((Axis2DLinear)axis).IsAxisHorizontal();

			float tickSize = ((Axis2DLinear)axis).TickSize;
			float halfTickSize = tickSize / 2;

			// Look up the major tick interval specified by the user
			double tickInterval = ((Axis2DLinear)axis).MajorTickInterval;
			float axisInterval = ((Axis2DLinear)axis).IntervalSpan;

			// In date mode any MajorTickInterval is ignored, so ticks appear only when
			// MajorTickCount is set; otherwise the zero check below returns.
			if (AxisMode.Date == axis.AxisMode)
				tickInterval = 0;
			if (0!=((Axis2DLinear)axis).MajorTickCount)
				tickInterval = (activeMaxValue - activeMinValue) / ((Axis2DLinear)axis).MajorTickCount;
			
			// Calculate a default interval if we are doing auto scale (for log set it too)
			if (AxisMode.ValueLog == axis.AxisMode)
				tickInterval = 10;

			// Exit if there is no tick incrementing set
			if (0 == tickInterval)
				return;

            // Avoid creating too many tick marks
			long numberOfTicks = (long)((activeMaxValue-activeMinValue)/tickInterval);
			if (numberOfTicks > 500) 
				tickInterval=(activeMaxValue-activeMinValue)/10;

			// Determine the starting point to draw the tick mark
			double curValue = 0;
			// Log mode always starts at the minimum, whatever the tick mode, so decades count from
			// activeMinValue.
			if(axis.AxisMode != AxisMode.ValueLog)
			{
				if (TickMode.OnStartAtMinValue == ((Axis2DLinear)axis).TickMode)
				{
					// Start drawing at minimum value
					curValue = activeMinValue;
				}
				else
				{
					// Start drawing nearest to interval defined
					double modInterval = Math.IEEERemainder(activeMinValue, tickInterval);
					if (0 == modInterval)
					{
						// We are exactly on some tick interval
						curValue = activeMinValue;
					}
					else
					{
						// We are not exactly on some tick interval, so
						// move marker to first interval found after minimum
						curValue = activeMinValue - (float)modInterval;

						// Check if we are off the axis
						if (curValue > activeMinValue)
						{
							// Move back one interval, Take us back on the axis
							curValue -= tickInterval;
						}
					} // Find nearest tick interval

				}// Determine the starting point
			}
			else // log mode
			{
				curValue = activeMinValue;

			}

			// Determine minor tick interval
			float tickIntervalSpan;
			if (totalMinorTicks != 0)
			{
				// The tick interval is turned into pixels by measuring how far it is from the
				// transformed zero. Abs keeps the span positive on axes that run backwards on
				// screen.
				tickIntervalSpan = Math.Abs(((Axis2DLinear)axis).TransformPoint(tickInterval) - ((Axis2DLinear)axis).TransformPoint(0));
				minorTickInterval = tickIntervalSpan / (totalMinorTicks+1);
				// In log mode the user's minor count is replaced by 9 marks per decade, placed at
				// log10(k) of the span for k = 1..9. For example, k = 2 lies at about 0.301 of the
				// decade width.
				if(axis.AxisMode == AxisMode.ValueLog)
				{
					totalMinorTicks = 9; // set this to 9 to draw all mins on the log axis
					minorTickInterval = 0;
				}
			}

            // Initialize a bunch of variables for rendering ticks and their labels below
			PointF pt1 = new PointF(0,0);
			PointF pt2 = new PointF(0,0);
			PointF labelPt = new PointF(0,0);
			float axisPos = 0;

			// Loop thru each major tickmark
			float minVisibleExtent = ((Axis2DLinear)axis).GetMinWorldExtent();
			float maxVisibleExtent = ((Axis2DLinear)axis).GetMaxWorldExtent();
	
			while (curValue <= activeMaxValue)
			{
				// Ticks use the position that ignores gap alignment. A gap-aligned label below may
				// be moved off the tick.
				axisPos = ((Axis2DLinear)axis).TransformPointNoGapAlign(curValue);

				// Draw the major tickmark, if we are on or after the beginning of the axis
				if (curValue >= activeMinValue)
				{
					if (bAxisHorizontal)
					{
						// Calculate the major tick
						pt1.X = axisPos;
						pt2.X = pt1.X;

						if (TickDrawStyle.InsideAxis == axisTickDrawStyle ||
							TickDrawStyle.Both == axisTickDrawStyle)
						{
							pt1.Y = startPoint.Y - tickSize;
						}
						else
						{
							pt1.Y = startPoint.Y;
						}

						if (TickDrawStyle.OutsideAxis == axisTickDrawStyle ||
							TickDrawStyle.Both == axisTickDrawStyle)
						{
							pt2.Y = startPoint.Y + tickSize;
						}
						else
						{
							pt2.Y = startPoint.Y;
						}

						// Label the tick, if label orientation is Left or Right, we still position the text at the
						// axis plot point, though move it off the axis a distance by the label offset.
						if(((Axis2DLinear)axis).IsGapAligned && AxisMode.ValueLog != axis.AxisMode)
						{
							labelPt.X = ((Axis2DLinear)axis).TransformPoint(curValue); // gap aligned
						}
						else
						{
							labelPt.X = axisPos;// non gap aligned, or log mode
						}

						// For Top or Right placement the label goes above the tick; otherwise it
						// goes below it.
						if (AxisPositionType.Top == ((Axis2DLinear)axis).AxisPosition ||
							AxisPositionType.Right == ((Axis2DLinear)axis).AxisPosition)
						{
							labelPt.Y = pt1.Y-axis.LabelOffset;
						}
						else
						{
							// Left, Bottom
							labelPt.Y = pt2.Y+axis.LabelOffset;
						}

					} // Axis is on the X
					else
					{
						// Calculate the major tick mark
						pt1.Y = axisPos;
						pt2.Y = pt1.Y;

						if (TickDrawStyle.OutsideAxis == axisTickDrawStyle ||
							TickDrawStyle.Both == axisTickDrawStyle)
						{
							pt1.X = startPoint.X - tickSize;
						}
						else
						{
							pt1.X = startPoint.X;
						}
						if (TickDrawStyle.InsideAxis == axisTickDrawStyle ||
							TickDrawStyle.Both == axisTickDrawStyle)
						{
							pt2.X = startPoint.X + tickSize;
						}
						else
						{
							pt2.X = startPoint.X;
						}

						if(((Axis2DLinear)axis).IsGapAligned)
						{
							labelPt.Y = ((Axis2DLinear)axis).TransformPoint(curValue); // gap aligned
						}
						else
						{
							labelPt.Y = axisPos;// non gap aligned
						}

						// Label the tick, if label orientation is Left or Right, we still position the text at the
						// axis plot point, though move it off the axis a distance by the label offset.
						if (AxisPositionType.Right == ((Axis2DLinear)axis).AxisPosition ||
							AxisPositionType.Top == ((Axis2DLinear)axis).AxisPosition)
						{
							labelPt.X = pt2.X + axis.LabelOffset;
						}
						else
						{
							// Left, Bottom
							labelPt.X = pt1.X - axis.LabelOffset;
						}

					} // Axis is on the Y axis

					
					// Draw the major tick line above
					g.DrawLine(pen, pt1, pt2);

					// X-axis specific tick labeling
					string itemLabel = null;
					// On a position-mode X axis the value is truncated to an int and mapped
					// through the sorted data points, so the label comes from the record at that
					// place and not from the raw value.
					if( (axis.GetAxisType() == AxisTypes.X) && ((Axis2DLinear)axis).AxisMode == AxisMode.Position )
					{
						int recIndex;
						recIndex = ((AxisX)axis).GetSortedDataPoint((int)curValue);// returns the index into the sorter
						itemLabel = ((Axis2DLinear)axis).GetLabel(recIndex);// calls GetXLabel() in the derived x axis class.
					}
					else
					{
						itemLabel = ((Axis2DLinear)axis).GetLabel(curValue);
					}
					// only show labels in range if gap aligned, since all if non gap aligned
					if (((Axis2DLinear)axis).IsGapAligned && AxisMode.ValueLog != axis.AxisMode )
					{
						// this is gap aligned
						// skip obscure ticks
						if( (bAxisHorizontal==true && labelPt.X >= minVisibleExtent && bAxisHorizontal!=false && labelPt.X <= maxVisibleExtent) ||
							(bAxisHorizontal==false && labelPt.Y <= maxVisibleExtent && bAxisHorizontal==false && labelPt.Y >= minVisibleExtent) )
						{
							// do not show labels obscure
							axis.LabelProperties.DrawString(e, itemLabel, labelPt);
						}
					}
					else
					{
						// non gap aligned, or log mode
						axis.LabelProperties.DrawString(e, itemLabel, labelPt);
					}

				} // Draw the major tickmark
				
				// Draw the minor tickmark
				for (int minorTickCounter=1; minorTickCounter <= totalMinorTicks; minorTickCounter++)
				{
					if (bAxisHorizontal)
					{
						if(axis.AxisMode == AxisMode.ValueLog)
						{
							// Here k = 1 gives log10(1) = 0, so the first log minor mark lands on
							// the major tick itself.
							pt1.X = axisPos + (float)(Math.Log10((double)minorTickCounter) * axisInterval);
						}
						else
						{
							// Calculate the minor tickmark
							pt1.X = axisPos + (minorTickInterval * minorTickCounter);
						}
						pt2.X = pt1.X;

						// Draw the minor tick line above
						// Draw this minor tickmark, if we are on or after the beginning of the axis
						if (pt1.X >= minVisibleExtent && pt1.X <= maxVisibleExtent)
						{
							if (TickDrawStyle.InsideAxis == axisTickDrawStyle ||
								TickDrawStyle.Both == axisTickDrawStyle)
							{
								pt1.Y = startPoint.Y - halfTickSize;
							}
							else
							{
								pt1.Y = startPoint.Y;
							}

							if (TickDrawStyle.OutsideAxis == axisTickDrawStyle ||
								TickDrawStyle.Both == axisTickDrawStyle)
							{
								pt2.Y = startPoint.Y + halfTickSize;
							}
							else
							{
								pt2.Y = startPoint.Y;
							}

							g.DrawLine(pen, pt1, pt2);

						} // On or after the beginning of the axis

					}// Axis is on the X
					else
					{
						// Calculate the minor tickmark
						if(axis.AxisMode == AxisMode.ValueLog)
						{
							pt1.Y = axisPos - (float)(Math.Log10((double)minorTickCounter) * axisInterval);
						}
						else
						{
							pt1.Y = axisPos - (minorTickInterval * minorTickCounter);
						}
						pt2.Y = pt1.Y;

						// Draw the minor tick line above
						// Draw this minor tickmark, if we are on or after the beginning of the axis
						if (pt1.Y >= minVisibleExtent && pt1.Y <= maxVisibleExtent)
						{
							if (TickDrawStyle.OutsideAxis == axisTickDrawStyle ||
								TickDrawStyle.Both == axisTickDrawStyle)
							{
								pt1.X = startPoint.X - halfTickSize;
							}
							else
							{
								pt1.X = startPoint.X;
							}
							if (TickDrawStyle.InsideAxis == axisTickDrawStyle ||
								TickDrawStyle.Both == axisTickDrawStyle)
							{
								pt2.X = startPoint.X + halfTickSize;
							}
							else
							{
								pt2.X = startPoint.X;
							}

							g.DrawLine(pen, pt1, pt2);

						} // On or after the beginning of the axis

					} // Axis is on the Y axis

				} // Draw minor tickmark
				// In log mode each step multiplies by ten, so a start of 1 walks 1, 10, 100 and so
				// on.
				if(axis.AxisMode == AxisMode.ValueLog)
					curValue = curValue * 10;
					else
					curValue += tickInterval;

			} // While not done

		}

		/// <summary>
		/// Returns true if the point specified is over the object
		/// </summary>
		public override bool IsPointInObject(Point p, ChartMouseEventArgs chartArgs)
		{
			// When the point is over the axis, the mouse arguments are tagged with the logical
			// axis and its type so handlers get the axis and not this visual.
			bool over = base.IsPointInObject(p);
						
			if(over)
			{
				chartArgs.Sender = this.axis;
				chartArgs.SenderType = axis.GetType();
			}
			
			return over;
		}
	}

	#endregion axisVisual

	#region Begin Class AxisVisual2DX
	/// <summary>
	/// Visual that renders an X-Axis.
	/// </summary>
	public class AxisVisual2DX : AxisVisualLinear
	{
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="axis">Reference to the <see cref="AxisBase"/> object that logically represents the axis.</param>
		/// <param name="startPoint">Starting point of axis</param>
		/// <param name="endPoint">Ending point of axis</param>
		/// <param name="rectHitTest">Hittest rectangle of axis</param>
		public AxisVisual2DX(AxisBase axis,PointF startPoint, PointF endPoint,RectangleF rectHitTest) : base(axis, startPoint,endPoint,rectHitTest)
		{
		}
		
		/// <summary>
		/// Renders the axis.
		/// </summary>
		public override void Paint(PaintEventArgs e)
		{
			// This only passes painting on to the linear axis, and it also swallows exceptions.
			try
			{
				Graphics g = e.Graphics;
				base.Paint(e);

			}
			// Ignore any exceptions
			catch(Exception ex)
			{
			}
		}

	}
	#endregion

	#region Begin Class AxisVisual2DY
	/// <summary>
	/// Visual that renders a Y-Axis.
	/// </summary>
	public class AxisVisual2DY : AxisVisualLinear
	{
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="axis">Reference to the <see cref="AxisBase"/> object that logically represents the axis.</param>
		/// <param name="startPoint">Starting point of axis</param>
		/// <param name="endPoint">Ending point of axis</param>
		/// <param name="rectHitTest">Hittest rectangle of axis</param>
		public AxisVisual2DY(AxisBase axis,PointF startPoint, PointF endPoint,RectangleF rectHitTest) : base(axis, startPoint,endPoint,rectHitTest)
		{
		}
		
		/// <summary>
		/// Renders the axis.
		/// </summary>
		public override void Paint(PaintEventArgs e)
		{
			try
			{
				base.Paint(e);
			}
			// Ignore any exceptions
			catch(Exception ex)
			{
			}
		}

	}
	#endregion

	#region Angular Grid

	/// <summary>
	/// Visual that renders an angular grid.
	/// </summary>
	public class GridAngular : AxisVisualBase
	{
		internal PointF centerPoint = new PointF(0,0);

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="axis">Reference to the <see cref="AxisBase"/> object that logically represents the grid.</param>
		/// <param name="center">Point that is the center for the grid.</param>
		public GridAngular(AxisBase axis,PointF center) : base(axis)
		{
			this.centerPoint = center;
		}

		/// <summary>
		/// Renders the grid.
		/// </summary>
		public override void Paint(PaintEventArgs e)
		{
			try
			{
				Graphics g = e.Graphics;

				if (axis.GridLinesOn) 
				{
					DrawGridLines(e);
				}
			}
			// Ignore any exceptions
			catch (Exception ex)
			{
			}

		} // Paint()

		/// <summary>
		/// Draws the gridlines within the grid.
		/// </summary>
		/// <param name="e">Paint arguments.</param>
		protected void DrawGridLines(PaintEventArgs e)
		{
			try
			{
				Graphics g = e.Graphics;

                // Draw the grid lines using major tickmark spacing

				// Get some commonly used values
				double tickInterval = ((AxisAngular)axis).GetTickIntervalSpan();
				// A zero span would never move the loop below forward, so no spokes are drawn.
				if (0 == tickInterval)
					return;

				// Determine the starting point to draw the grid line
				float activeMinValue = (float)((AxisAngular)axis).GetActiveMinValue();
				float activeMaxValue = (float)((AxisAngular)axis).GetActiveMaxValue();
				float degreesPerRevolution = ((AxisAngular)axis).DegreesPerRevolution;

				double curValue = 0;

				// Ensure we have some axis spacing. Note: this sets the default spacing
				// for an angular axis.
				long numberOfTicks = (long)((activeMaxValue-activeMinValue)/tickInterval);
				// This is the same 500-tick cap as on the linear axes: the interval falls back to
				// a tenth of the active range.
				if (numberOfTicks > 500) 
					tickInterval=(activeMaxValue-activeMinValue)/10;

				if (TickMode.OnStartAtMinValue == ((AxisAngular)axis).TickMode)
				{
					// Start drawing at minimum value
					curValue = activeMinValue;
				}
				else
				{
					// Start drawing nearest to interval defined
					double modInterval = Math.IEEERemainder(activeMinValue, tickInterval);
					if (0 == modInterval)
					{
						// We are exactly on some tick interval
						curValue = activeMinValue;
					}
					else
					{
						// We are not exactly on some tick interval, so
						// move marker to first interval found after minimum
						curValue = activeMinValue - (float)modInterval;

						// Check if we are off the axis
						if (curValue > activeMinValue)
						{
							// Move back one interval, Take us back on the axis
							curValue -= tickInterval;
						}
					}// Find nearest tick interval

				}// Determine the starting point

				// Loop thru each major tickmark
				PointF endPoint;

				bool terminateDisplay = false;
				// Besides passing the maximum, the loop also ends after one full revolution, so
				// spokes are never drawn twice on top of each other. For example, with 360 degrees
				// per revolution, a minimum of 0 and an interval of 30, spokes are drawn at 0
				// through 330 and the loop stops at 360.
				while (curValue <= activeMaxValue && (!terminateDisplay))
				{
					// Draw the gridline, if we are on or after the beginning of the axis
					if (curValue >= activeMinValue)
					{
						// Draw the gridline
						endPoint = ((AxisAngular)axis).TransformPointOnAxis(curValue,0);
						Line gridLine = ((AxisAngular)axis).GridLineProperties;
						gridLine.PaintLine(e,centerPoint,endPoint);
					} // On or after the beginning of the axis

					// Move to the next interval
					curValue += tickInterval;

					// Never display multiple gridlines for a single revolution and
					// Avoid infinite loops
					if (curValue >= activeMinValue+degreesPerRevolution)
					{
						terminateDisplay = true;
					}

				} // While not done

			}
			// Ignore any exceptions
			catch (Exception ex)
			{
			}

		}
	}
	#endregion

	#region Begin class GridLinear
	/// <summary>
	/// Visual that renders a gridline.
	/// </summary>
	public class GridLinear : AxisVisualBase
	{
		internal PointF startPoint = new PointF(0,0);
		internal PointF endPoint = new PointF(0,0);
		/// <summary>
		/// These are the pixel ends of each grid line across the other axis: Y values for a
		/// horizontal axis and X values for a vertical one.
		/// </summary>
		internal float depAxisStart;
		internal float depAxisEnd;

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="axis">Reference to the <see cref="AxisBase"/> object that logically represents the grid.</param>
		/// <param name="startPoint">Starting point of grid</param>
		/// <param name="endPoint">Ending point of grid</param>
		public GridLinear(AxisBase axis,PointF startPoint, PointF endPoint, float dependentAxisStart, float dependentAxisEnd) : base(axis)
		{
			this.startPoint = startPoint;
			this.endPoint = endPoint;
			this.depAxisStart = dependentAxisStart;
			this.depAxisEnd = dependentAxisEnd;
		}

		/// <summary>
		/// Renders the grid.
		/// </summary>
		public override void Paint(PaintEventArgs e)
		{
			try
			{
				Graphics g = e.Graphics;

				if (axis.GridLinesOn)
				{
					DrawGridLines(e);
				}
			}
			// Ignore any exception
			catch (Exception ex)
			{
			}

		} // Paint()

		/// <summary>
		/// Draws the gridlines within the grid.
		/// </summary>
		/// <param name="e">Paint arguments.</param>
		protected void DrawGridLines(PaintEventArgs e)
		{
			try
			{
				Graphics g = e.Graphics;
				SmoothingMode lastSmoothingMode = g.SmoothingMode;
				g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;

				// Draw the grid lines using major tickmark spacing

				// Get some commonly used values
				double activeMinValue = ((Axis2DLinear)axis).GetActiveMinValue();
				double activeMaxValue = ((Axis2DLinear)axis).GetActiveMaxValue();
				bool bAxisHorizontal = ((Axis2DLinear)axis).IsAxisHorizontal();

				// Look up the tick spacing
				double tickInterval = ((Axis2DLinear)axis).MajorTickInterval;
				// The interval rules match AxisVisualLinear.DrawTickMarks, so grid lines sit on
				// the major ticks: date mode needs a tick count, a tick count overrides the
				// interval, log mode uses 10, and the 500 cap applies.
				if(AxisMode.Date == axis.AxisMode)
					tickInterval = 0;
				if (0!=((Axis2DLinear)axis).MajorTickCount)
					tickInterval = (activeMaxValue - activeMinValue) / ((Axis2DLinear)axis).MajorTickCount;
			
				// Calculate a default interval if we need any
				if (AxisMode.ValueLog == axis.AxisMode)
					tickInterval = 10;

				// Exit if there is no interval
				if (0 == tickInterval)
					return;

				// Ensure low memory conditions do not occure due to too many ticks
				long numberOfTicks = (long)((activeMaxValue-activeMinValue)/tickInterval);
				if (numberOfTicks > 500) 
					tickInterval=(activeMaxValue-activeMinValue)/10;

				// Determine the starting point to draw the grid line
				double curValue = 0;

				if (TickMode.OnStartAtMinValue == ((Axis2DLinear)axis).TickMode)
				{
					// Start at minimum value
					curValue = activeMinValue;
				}
				else
				{
					// Start drawing nearest to interval defined
					double modInterval = Math.IEEERemainder(activeMinValue, tickInterval);
					if (0 == modInterval)
					{
						// We are exactly on some tick interval
						curValue = activeMinValue;
					}
					else
					{
						// We are not exactly on some tick interval, so
						// move marker to first interval found after minimum
						curValue = activeMinValue - (float)modInterval;

						// Check if we are off the axis
						if (curValue > activeMinValue)
						{
							// Move back one interval, Take us back on the axis
							curValue -= tickInterval;
						}
					} // Find nearest tick interval
				} // OnStartAtMinValue==true


				//log mode
				if(axis.AxisMode == AxisMode.ValueLog)
				{
					curValue = activeMinValue;
				}
				


				// Loop thru each major tickmark
				PointF tempStart = new PointF();
				PointF tempEnd = new PointF();
				float axisPos = 0;
				float minVisibleExtent = ((Axis2DLinear)axis).GetMinWorldExtent();
				float maxVisibleExtent = ((Axis2DLinear)axis).GetMaxWorldExtent();

				while (curValue <= activeMaxValue)
				{
					// Draw the gridline, if we are on or after the beginning of the axis
					// and no obscured by too many ticks
					if (curValue >= activeMinValue)
					{
						axisPos = ((Axis2DLinear)axis).TransformPointNoGapAlign(curValue);
						// Draw the gridline
						if(axis.AxisMode == AxisMode.ValueLog)
						{
							float interval = ((Axis2DLinear)axis).IntervalSpan;
							// This runs i = 1..10. The line for i = 10 lies one full decade width
							// further on, at the next decade's position.
							for(int i = 1; i<=10;i++)
							{
								if (bAxisHorizontal)
								{
									tempStart.X = axisPos + (float)(Math.Log10((double)i) * interval);
									tempEnd.X = axisPos + (float)(Math.Log10((double)i) * interval);
									tempStart.Y = depAxisStart;
									tempEnd.Y = depAxisEnd;
								}
								else
								{
									tempStart.Y = axisPos - (float)(Math.Log10((double)i) * interval);
									tempEnd.Y = axisPos - (float)(Math.Log10((double)i) * interval);
									tempStart.X = depAxisStart;
									tempEnd.X = depAxisEnd;
								}	 
								((Axis2DLinear)axis).GridLineProperties.PaintLine(e,tempStart,tempEnd);
							}
						}
						else
						{
							if (bAxisHorizontal)
							{
								tempStart.X = axisPos;
								tempEnd.X = axisPos;
								tempStart.Y = depAxisStart;
								tempEnd.Y = depAxisEnd;
							}
							else
							{
								tempStart.Y = axisPos;
								tempEnd.Y = axisPos;
								tempStart.X = depAxisStart;
								tempEnd.X = depAxisEnd;
							}
							((Axis2DLinear)axis).GridLineProperties.PaintLine(e,tempStart,tempEnd);
						}
					} // On or after the beginning of the axis

					// Move to the next interval
					if(axis.AxisMode == AxisMode.ValueLog)
					{
						curValue = curValue*10;
						// The loop stops once the next decade reaches the maximum, so no decade is
						// started at or beyond activeMaxValue.
						if(curValue >= activeMaxValue) break;
					}
						else
					curValue += tickInterval;

				} // While not done
				g.SmoothingMode = lastSmoothingMode;

			}
			// Ignore any exception
			catch (Exception ex)
			{
			}

		} // DrawGridLines()
	}
	#endregion

	#region Radial Grid

	/// <summary>
	/// Visual that renders a radial grid.
	/// </summary>
	public class GridRadial : AxisVisualBase
	{
		internal PointF centerPoint = new PointF(0,0);

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="axis">Reference to the <see cref="AxisBase"/> object that logically represents the radial grid.</param>
		/// <param name="center">Point that is the center for the grid.</param>
		public GridRadial(AxisBase axis,PointF center) : base(axis)
		{
			this.centerPoint = center;
		}

		/// <summary>
		/// Renders the grid.
		/// </summary>
		public override void Paint(PaintEventArgs e)
		{
			try
			{
				Graphics g = e.Graphics;

				if (axis.GridLinesOn) 
				{
					DrawGridLines(e);
				}
			}
			// Ignore exceptions
			catch (Exception ex)
			{
			}

		} // Paint()

		/// <summary>
		/// Draws the gridlines within the grid.
		/// </summary>
		/// <param name="e">Paint arguments.</param>
		protected void DrawGridLines(PaintEventArgs e)
		{
			try
			{
				Graphics g = e.Graphics;

				// Get some commonly used values
				double tickInterval = ((AxisRadial)axis).MajorTickInterval;
				if (0 == tickInterval)
					return;

				double activeMinValue = ((AxisRadial)axis).GetActiveMinValue();
				double activeMaxValue = ((AxisRadial)axis).GetActiveMaxValue();

				// Determine the starting point to draw the gridline
				double curValue = 0;
				if (TickMode.OnStartAtMinValue == ((AxisRadial)axis).TickMode)
				{
					// Start drawing at minimum value
					curValue = activeMinValue;
				}
				else
				{
					double modInterval = Math.IEEERemainder(activeMinValue, tickInterval);
					if (0 == modInterval)
					{
						curValue = activeMinValue;
					}
					else
					{
						curValue = activeMinValue - (float)modInterval;

						if (curValue > activeMinValue)
						{
							curValue -= tickInterval;
						}
					}
				} 

				// Loop thru each major tickmark
				RectangleF rect = new RectangleF(0,0,0,0);
				float radius = 0;
				float minVisibleExtent = ((AxisRadial)axis).GetMinWorldExtent();
				float maxVisibleExtent = ((AxisRadial)axis).GetMaxWorldExtent();

				while (curValue <= activeMaxValue)
				{
					// Get the radial position of the tickmark
					PointF curPoint = ((AxisRadial)axis).TransformToPoint(curValue);
		
					// Draw the gridline, if we are on or after the beginning of the axis
					if (curValue >= activeMinValue)
					{
						// Calculate a radius for the circle
						radius = curPoint.X - centerPoint.X;

						// Calculate the upper-left hand point of the circle
						rect.X = centerPoint.X - radius;
						rect.Y = centerPoint.Y - radius;
						rect.Width = radius * 2;
						rect.Height = radius * 2;

						// Draw the gridline
						Line gridLine = ((AxisRadial)axis).GridLineProperties;
						gridLine.PaintCircle(e,rect);

					} // On or after the beginning of the axis

					// Move to the next interval
					curValue += tickInterval;

				} // While not done

			}
			catch (Exception ex)
			{
			}

		} // DrawGridLines()

	}
	#endregion

	#region Begin Class ImageMapContext
	/// <summary>
	/// This holds the chart, the HTML writer and the current 3D grid object together while an image
	/// map is written.
	/// </summary>
	public class ImageMapContext
	{
		// Reference to the chart beignputted
		private Grid propGrid = null;

		/// <summary>
		/// Reference to the chart beignputted.
		/// </summary>
		public Grid Grid
		{
			get {return propGrid;}
			set {propGrid = value;}
		}

		// Reference to the output beignputted
		private System.Web.UI.HtmlTextWriter propOutput = null;

		/// <summary>
		/// Reference to the output beignputted.
		/// </summary>
		public System.Web.UI.HtmlTextWriter Output
		{
			get {return propOutput;}
			set {propOutput = value;}
		}

		// Reference to the grid object3d to putput
		private VisualGridObject3D propVisualGridObj3D = null;
		/// <summary>
		/// Reference to the grid object3d to putput
		/// </summary>
		public VisualGridObject3D VisualGridObj3D
		{
			get {return propVisualGridObj3D;}
			set {propVisualGridObj3D = value;}
		}

		/// <summary>
		/// Constructor for ImageMap.ImageMapContext
		/// </summary>
		/// <param name="grid">Reference to the grid being putputted.</param>
		/// <param name="output">Reference to the output being putputted.</param>
		/// <param name="visGridObj3D">Reference to the grid object3d to output</param>
		public ImageMapContext(Grid grid, System.Web.UI.HtmlTextWriter output,VisualGridObject3D visGridObj3D)
		{
			// Store the incoming parameters
			this.propGrid = grid;
			this.propOutput = output;
			this.propVisualGridObj3D = visGridObj3D;
		}

	}
	#endregion
	
	#region Begin class LimitVisualBase
	/// <summary>
	/// Base visual that renders an limit line or band.
	/// </summary>
	public class LimitVisualBase : VisualGridObject
	{
		internal LimitLine limitLine = null;
		internal AxisX axisX = null;
		internal AxisY axisY = null;

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="limit">Limit to visualize.</param>
		/// <param name="xAxis">X-Axis to calculate the edge of the axis.</param>
		/// <param name="yAxis">Y-Axis to calculate coordinate to visualize.</param>
		public LimitVisualBase(LimitLine limit, AxisX xAxis, AxisY yAxis)
		{
			this.limitLine = limit;
			this.axisX = xAxis;
			this.axisY = yAxis;
		}


	}
	#endregion
	
	#region Begin class LimitVisualFill
	/// <summary>
	/// Visual that renders a band limit.
	/// </summary>
	public class LimitVisualFill : LimitVisualBase
	{
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="limit">Limit to visualize.</param>
		/// <param name="xAxis">X-Axis to calculate the edge of the axis.</param>
		/// <param name="yAxis">Y-Axis to calculate coordinate to visualize.</param>
		public LimitVisualFill(LimitLine limit,AxisX xAxis, AxisY yAxis) : base(limit, xAxis,yAxis)
		{
		}

		/// <summary>
		/// Renders the limit.
		/// </summary>
		public override void Paint(PaintEventArgs e)
		{
			try
			{
				// Check if we are to fill inside
				if (LimitFillMode.Inside == limitLine.LimitFillMode && LimitLineMode.Both == limitLine.LimitLineMode)
				{
					// Fill inside ticks on both lines
					if (limitLine.HighValue > limitLine.LowValue)
					{
						float highY = axisY.TransformPoint(limitLine.HighValue);
						float lowY = axisY.TransformPoint(limitLine.LowValue);
						FillRect(e,highY,lowY);
					}
				}
				else if (LimitFillMode.Outside == limitLine.LimitFillMode)
				{
					// Fill the band above the high value, and below the low value
					if (LimitLineMode.Both == limitLine.LimitLineMode ||
						LimitLineMode.HighLine == limitLine.LimitLineMode)
					{
						// The band above the high line runs from the minimum world extent to the
						// high value's pixel position, so it is passed as (top, bottom).
						float highY = axisY.TransformPoint(limitLine.HighValue);
						float lowY = axisY.GetMinWorldExtent();
						FillRect(e,lowY,highY);
					}
					
					if (LimitLineMode.Both == limitLine.LimitLineMode ||
						LimitLineMode.LowLine == limitLine.LimitLineMode)
					{
						// The band below the low line runs from the low value's pixel position to
						// the maximum world extent.
						float lowY = axisY.TransformPoint(limitLine.LowValue);
						float highY = axisY.GetMaxWorldExtent();
						FillRect(e,lowY,highY);
					}
				}
			}
			// Ignore any exceptions
			catch (Exception ex)
			{
			}

		} // Paint()

		/// <summary>
		/// Renders the rectangle with the beign attributes.
		/// </summary>
		/// <param name="e">Paint arguments.</param>
		/// <param name="topY">Top of the rectangle.</param>
		/// <param name="bottomY">Bottom of the rectangle</param>
		protected void FillRect(PaintEventArgs e, float topY, float bottomY)
		{
			try
			{
				RectangleF rectBounds = new RectangleF();

				// Fill in the correct direction based on the axis
				if (axisX.IsAxisHorizontal())
				{
					// Just make sure our top is really on top
					if (topY < bottomY)
					{
						rectBounds.X = axisX.GetMinWorldExtent();
						rectBounds.Y = topY;
						rectBounds.Width = axisX.GetMaxWorldExtent() - axisX.GetMinWorldExtent();
						rectBounds.Height = bottomY - topY;
						limitLine.FillProperties.FillRectInvalidateParent(e,rectBounds.Location,rectBounds.Size);
					}
				} // horizontal axis
				else
				{
					// Just make sure our top is really on top
					if (topY > bottomY)
					{
						rectBounds.X = bottomY;
						rectBounds.Y = axisX.GetMaxWorldExtent();
						rectBounds.Width = topY - bottomY;
						rectBounds.Height = axisX.GetMinWorldExtent() - axisX.GetMaxWorldExtent();
						limitLine.FillProperties.FillRectInvalidateParent(e,rectBounds.Location,rectBounds.Size);
					}
				} // vertical axis
			}
			// Ignore any exceptions
			catch (Exception ex)
			{
			}
			
		}
	}
	#endregion

	#region Begin class LimitVisualLine
	/// <summary>
	/// Visual that renders a line limit.
	/// </summary>
	public class LimitVisualLine : LimitVisualBase
	{
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="limit">Limit to visualize.</param>
		/// <param name="xAxis">X-Axis to calculate the edge of the axis.</param>
		/// <param name="yAxis">Y-Axis to calculate coordinate to visualize.</param>
		public LimitVisualLine(LimitLine limit, AxisX xAxis, AxisY yAxis) : base(limit, xAxis,yAxis)
		{
		}

		/// <summary>
		/// Renders the limit.
		/// </summary>
		public override void Paint(PaintEventArgs e)
		{
			// Disable antialiasing for the line pens
			SmoothingMode lastSmoothingMode = e.Graphics.SmoothingMode;
			// Antialiasing is turned off for crisp limit lines. The earlier mode is put back after
			// the try, so it is restored even if drawing throws.
			e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.None;

			try
			{
				// Draw the high line
				if (LimitLineMode.Both == limitLine.LimitLineMode ||
					LimitLineMode.HighLine == limitLine.LimitLineMode)
				{
					float highY = axisY.TransformPoint(limitLine.HighValue);
					DrawLine(e,highY);
				}

				// Draw the low line
				if (LimitLineMode.Both == limitLine.LimitLineMode ||
					LimitLineMode.LowLine == limitLine.LimitLineMode)
				{
					float lowY = axisY.TransformPoint(limitLine.LowValue);
					DrawLine(e,lowY);
				}

			}
			// Ignore any exceptions
			catch (Exception ex)
			{
			}

			e.Graphics.SmoothingMode = lastSmoothingMode;

		} // Paint()

		/// <summary>
		/// Renders the line with the limit attributes.
		/// </summary>
		/// <param name="e">Paint arguments.</param>
		/// <param name="valY">Y-Position of the line.</param>
		protected void DrawLine(PaintEventArgs e, float valY)
		{
			try
			{
				PointF startPoint = new PointF();
				PointF endPoint = new PointF();

				// Get the points in the correct direction based on the axis
				if (axisX.IsAxisHorizontal())
				{
					startPoint.X = axisX.GetMinWorldExtent();
					endPoint.X = axisX.GetMaxWorldExtent();
					startPoint.Y = valY;
					endPoint.Y = valY;
				} // Horizontal axis
				else
				{
					startPoint.Y = axisX.GetMinWorldExtent();
					endPoint.Y = axisX.GetMaxWorldExtent();
					startPoint.X = valY;
					endPoint.X = valY;
				} // Vertical axis

				// Paint the line
				limitLine.LineProperties.PaintLine(e,startPoint,endPoint);
					
			}
			// Ignore any exceptions
			catch (Exception ex)
			{
			}

		}
	}
	#endregion
}
