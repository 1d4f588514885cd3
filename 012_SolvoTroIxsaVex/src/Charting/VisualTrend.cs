/*
 * Draws trend overlays in screen space by passing trend values through the axes' TransformPoint.
 * Min/max trends draw two lines spanning the X axis extent. Standard-deviation trends draw a pair
 * of lines for each multiple of the deviation. Polynomial trends sample the fitted curve and draw
 * it as one curve. The moving-average and spline classes only forward their constructor arguments.
 * Each Paint swaps X and Y when the X axis is not horizontal, and catches every exception, so a
 * failing trend draws nothing or only part of itself.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	#region Trend Visuals (TrendVisualBase derived classes)
	public class TrendVisualMinMax: TrendVisualBase
	{
		public TrendVisualMinMax(TrendBase trend,AxisX xAxis, AxisY yAxis):base(trend,xAxis,yAxis){}

		

		public override void Paint(PaintEventArgs e)
		{
			try
			{
				// Both bounds go through the Y axis, so fy and fys are screen positions along the
				// value direction, not raw data values.
				float fy= axisY.TransformPoint(((TrendMinMax)trend).Min);
				float fys= axisY.TransformPoint(((TrendMinMax)trend).Max);

				PointF p1= new PointF();
				PointF p2= new PointF();
				// The lines run from the X axis minimum extent to its maximum extent; for a
				// vertical X axis the same extents go into Y and the value goes into X.
				if(this.axisX.IsAxisHorizontal())
				{
					p1.X= this.axisX.GetMinWorldExtent();
					p2.X= this.axisX.GetMaxWorldExtent();
					p1.Y= p2.Y= fy;
				}
				else
				{
					p1.Y= this.axisX.GetMinWorldExtent();
					p2.Y= this.axisX.GetMaxWorldExtent();
					p1.X= p2.X= fy;
				}
				
				//draw min 
				System.Drawing.Drawing2D.SmoothingMode oldMode = 
					e.Graphics.SmoothingMode;
				e.Graphics.SmoothingMode = 
					System.Drawing.Drawing2D.SmoothingMode.None;
				
				this.trend.LineProperties.PaintLine(e, p1, p2);
		
		
				//draw max
				if(this.axisX.IsAxisHorizontal())
				{
					p1.Y= p2.Y= fys;
				}
				else
				{
					p1.X= p2.X= fys;
				}	
				this.trend.LineProperties.PaintLine(e, p1, p2);
				e.Graphics.SmoothingMode = oldMode;	
			}
			catch(System.Exception)
			{
			}
		}
		
	}
	public class TrendVisualMovingAvg: TrendVisualBase
	{
		public TrendVisualMovingAvg(TrendBase trend,AxisX xAxis, AxisY yAxis):base(trend,xAxis,yAxis){}
	}
	public class TrendVisualSplineFit: TrendVisualBase
	{
		public TrendVisualSplineFit(TrendBase trend,AxisX xAxis, AxisY yAxis):base(trend,xAxis,yAxis){}
	}
	
	public class TrendVisualStandardDeviation: TrendVisualBase
	{
		public TrendVisualStandardDeviation(TrendBase trend, AxisX xAxis, AxisY yAxis):base(trend,xAxis,yAxis){}

		public override void Paint(PaintEventArgs e)
		{
			try
			{
				TrendStandardDeviation ts = (TrendStandardDeviation) trend;

				float new_y = (float) ts.Mean;
				float stdev = (float) ts.StandardDeviation;

				int numStdev = ts.NumberOfDevs;

				PointF p1 = new PointF();
				PointF p2 = new PointF();
				
				PointF p3 = new PointF();
				PointF p4 = new PointF();

				// The loop runs for each k from 1 to NumberOfDevs; with a mean of 50, a deviation
				// of 5 and two deviations, it draws lines at 55 and 45, then at 60 and 40. A count
				// of zero or less draws nothing.
				for(int index = 1; index <= numStdev; index++)
				{
					float currentStdevFromMean = index * stdev;
					float fy = this.axisY.TransformPoint(new_y + currentStdevFromMean);
					float fys = this.axisY.TransformPoint(new_y - currentStdevFromMean);

					if(this.axisX.IsAxisHorizontal())
					{
						p1.X = this.axisX.GetMinWorldExtent();
						p2.X = this.axisX.GetMaxWorldExtent();
						p1.Y = fy;
						p2.Y = fy;

						p3.X = p1.X;
						p4.X = p2.X;
						p3.Y = fys;
						p4.Y = fys;
					}
					else
					{
						p1.Y = this.axisX.GetMinWorldExtent();
						p2.Y = this.axisX.GetMaxWorldExtent();
						p1.X = fy;
						p2.X = fy;

						p3.Y= p1.Y;
						p4.Y= p2.Y;
						p3.X = fys;
						p4.X= fys;
					}
				
					//draw max 
					System.Drawing.Drawing2D.SmoothingMode oldMode = 
						e.Graphics.SmoothingMode;
					e.Graphics.SmoothingMode = 
						System.Drawing.Drawing2D.SmoothingMode.None;
				
					this.trend.LineProperties.PaintLine(e, p1, p2);
		
		
					//draw min
					this.trend.LineProperties.PaintLine(e, p3, p4);
					e.Graphics.SmoothingMode = oldMode;	
					
				} // End: for(index = 1; index <= numStdev; index++)
			}
			catch(System.Exception)
			{
			}
		}

	} // End: TrendVisualStandardDeviation class defn

	/// <summary>
	/// Summary description for TrendVisualVariableOrderPolynomial.
	/// </summary>
	public class TrendVisualVariableOrderPolynomial: TrendVisualBase
	{
		public TrendVisualVariableOrderPolynomial(TrendBase trend,AxisX xAxis, AxisY yAxis):base(trend, xAxis, yAxis){}

		public override void Paint( PaintEventArgs e )
		{
			try
			{
				Graphics g = e.Graphics;

				TrendVariableOrderPolynomial ts = (TrendVariableOrderPolynomial) trend;

				// With 200 samples the step is (xMax - xMin)/199, so with xMin 0 and xMax 199 it
				// is 1, and the samples fall at 0, 1, …, 199.
				int points = 200;
				System.Collections.ArrayList al = new System.Collections.ArrayList(points);

				float xMin = (float)this.axisX.GetActiveMinValue(); // get minimum data X-value
				float xMax = (float)this.axisX.GetActiveMaxValue(); // get maximum data X-value
				float xDelta = (xMax - xMin)/(points-1);
				float xValue = xMin;

				if(ts.Coefficients!=null)
				{
					// create points for N points (200 default)
					for(int index = 0; index < points; index++)
					{
						float x, y, yTransformed;
						
						// In data-array mode the screen position uses xValue + 1, while GetYOf
						// below is still evaluated at the unshifted xValue.
						if((int)this.axisX.AxisMode == (int)SolvoTro.IxsaVex.Charting.AxisModeTypes.AxisDataArray)
						{
							x = this.axisX.TransformPoint(xValue + 1); // transform it
						}
						else
						{
							x = this.axisX.TransformPoint(xValue); // transform it
						}
						y = ts.GetYOf(xValue);
					
						// A NaN or infinite value adds no point, so the curve joins the samples on
						// either side of the gap.
						if( float.IsInfinity(y) || float.IsNaN(y) )
						{
							// SKIP -- MATH ERROR!
						}
						else
						{
							yTransformed = this.axisY.TransformPoint(y); // transform it

							// Check to see if x, yTransformed are valid (i.e. within view frame)...
							if((Math.Abs(x) < 10000) && (Math.Abs(yTransformed) < 10000))
							{
								if(this.axisX.IsAxisHorizontal())
								{
									al.Add(new PointF(x, yTransformed));
								}
								else
								{
									al.Add(new PointF(yTransformed, x));
								}
							}
						}
						xValue += xDelta;
					}
					
					// The collected points are copied into an array for PaintCurve; when
					// Coefficients is null, nothing is drawn.
					PointF [] pts = new PointF[al.Count];

					for(int index = 0; index < al.Count; index++)
					{
						pts[index] = (PointF) al[index];
					}

					// draw it like a legend spline to handle scaling, rotation, etc.
					ts.LineProperties.PaintCurve(e, pts);
				}				
			}
			catch(System.Exception)
			{
			}
		}
	}

	#endregion
}
