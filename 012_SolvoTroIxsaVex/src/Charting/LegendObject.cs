/*
 * Represents one legend entry, tying a series (and, for per-point entries, a data point index) to
 * its owner legend and to a marker icon made by the chart type helper. Paint works in the
 * coordinates the legend set up and moves the origin to the entry's location. It then draws the
 * label in the legend's shared text area, adjusted for vertical alignment and rotation, and
 * finally an icon, a filled box or nothing according to the box mode. The name and color come from
 * the series through overridable methods.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for LegendObject.
	/// </summary>
	public class LegendObject : VisualObject
	{
		private MarkerIconBase markerIcon;
		private SeriesDrawing seriesDrawing;
		private Legend legend;
		/// <summary>
		/// The index stays 0 when the constructor without an index is used.
		/// </summary>
		internal int datapointIndex;

		public LegendObject(Legend newLegend, SeriesDrawing newSeriesDrawing, ChartTypeBase chartTypeHelper)
		{
			CommonConstructor(newLegend, newSeriesDrawing, chartTypeHelper);
		}

		public LegendObject(Legend newLegend, SeriesDrawing newSeriesDrawing, ChartTypeBase chartTypeHelper, int newDatapointIndex)
		{
			datapointIndex = newDatapointIndex;
			CommonConstructor(newLegend, newSeriesDrawing, chartTypeHelper);
		}

		private void CommonConstructor(Legend newLegend, SeriesDrawing newSeriesDrawing, ChartTypeBase chartTypeHelper)
		{
			legend = newLegend;
			seriesDrawing = newSeriesDrawing;
			// A series with no marker falls back to the legend's chart-wide marker type.
			MarkerType mType = seriesDrawing.MarkerType;
			if(mType == MarkerType.None)
				mType = legend.chartMarkerType;
			//create the correct kind of marker icon as determined by chart type
			markerIcon = chartTypeHelper.CreateMarkerIcon(this, mType);
		}

		public override void Paint(PaintEventArgs e)
		{
			base.Paint(e);
			
			Graphics g = e.Graphics;
			Matrix originalTransform = g.Transform;
			//translate the graphics origin by legend item location
			g.TranslateTransform(Location.X, Location.Y);
			
			Rectangle textRect = GetLegend().textRectangle;
			//the text should draw using a width equal to the max possible: only drawing height based on vert align
			textRect = new Rectangle(textRect.Location, textRect.Size);
			// This transform is saved after the move to the entry's location, so restoring it
			// later places the box or icon at the entry origin without the text offsets.
			Matrix transMatrix = g.Transform;
			int topAdjust = 0;
			// The origin moves to the text area's top, middle or bottom, and topAdjust keeps the
			// text rectangle starting at the area's top: with Top 4 and Height 20, Center moves to
			// 14 with topAdjust -10, so the text spans 4 to 24.
			switch(GetLegend().TextFormat.VerticalAlignment)
			{
				case StringAlignment.Near:
					g.TranslateTransform(textRect.Left, textRect.Top);
					topAdjust = 0;
					break;
				case StringAlignment.Center:
					g.TranslateTransform(textRect.Left, textRect.Top + textRect.Height/2);
					topAdjust = (-textRect.Height/2);
					break;
				case StringAlignment.Far:
					g.TranslateTransform(textRect.Left, textRect.Bottom);
					topAdjust = (-textRect.Height);
					break;
			}
			int aBoxAlignAdjust;
			double aRotateAngle = GetLegend().textPainter.RotateAngle;
			// The angle is folded toward 0 to 90: 120 becomes 60 and 270 becomes 90; a negative
			// angle such as -30 stays negative but has the same cosine as 30.
			aRotateAngle %= 180;
			if(aRotateAngle > 90)
			{
				aRotateAngle = 180 - aRotateAngle;
			}
			int aWidthToUse = 0;
			// At 90 degrees the cosine is zero, so the text height stands in for the width;
			// otherwise the width grows by 1/cos, so width 100 at 60 degrees gives 200.
			if(aRotateAngle == 90)
			{
				//90 degrees
				aWidthToUse = textRect.Height;
			}
			else
			{
				//x degrees
				//Cos(angle) = Adjacent/Hypotenuse
				double cosOfAngle = System.Math.Cos(((double)aRotateAngle/360.0)*2.0*Math.PI);
				//so hypotenuse = adjacent/cos(angle)
				aWidthToUse = (int)(textRect.Size.Width/cosOfAngle);
			}
			// The origin already sits at the text area, so the rectangle restarts at 0,0.
			textRect = new Rectangle(new Point(0,0), new Size(aWidthToUse, textRect.Size.Height));
			int boxPad = 3;
			// With boxes on the left, the text shifts right by an amount clamped between 0 and the
			// box diagonal (a 12 by 16 box caps it at 20); other alignments do not shift the text.
			if(GetLegend().BoxAlignment == LegendBoxAlignment.Left)
			{
				aBoxAlignAdjust = boxPad + (int)((GetLegend().BoxSize.Height)*Math.Tan(GetLegend().textPainter.RotateAngle/360f)*2.0*Math.PI);
				if(aBoxAlignAdjust < 0)
					aBoxAlignAdjust = 0;
				if(aBoxAlignAdjust > Math.Sqrt(Math.Pow(GetLegend().BoxSize.Width,2) + Math.Pow(GetLegend().BoxSize.Height,2)))
					aBoxAlignAdjust = (int)Math.Sqrt(Math.Pow(GetLegend().BoxSize.Width,2) + Math.Pow(GetLegend().BoxSize.Height,2));
			}
			else
				aBoxAlignAdjust = 0;
			// With AutoTextColor the label takes the series color from GetColor; otherwise the
			// DrawString overload without a color is used.
			if(GetLegend().AutoTextColor)
			{
				GetLegend().textPainter.DrawString(e,GetName(), new Rectangle(new Point(aBoxAlignAdjust,topAdjust), textRect.Size), GetColor());
			}
			else
			{
				GetLegend().textPainter.DrawString(e,GetName(), new Rectangle(new Point(aBoxAlignAdjust,topAdjust), textRect.Size));
			}
			g.Transform = transMatrix;
			// IconsOn delegates to the marker icon, BoxesOn fills the legend's shared box position
			// and size in the series color, and other modes draw nothing.
			switch(GetLegend().BoxMode)
			{
				case LegendBoxMode.IconsOn:
					markerIcon.Paint(e);
					break;
				case LegendBoxMode.BoxesOn:
					Size boxSize = GetLegend().BoxSize;
					Point boxLocation = GetLegend().boxLocation;
					using(Brush brush = new SolidBrush(GetColor()))
					{
						g.FillRectangle(brush, new Rectangle(boxLocation, boxSize));
					}
					break;
				default: //Off
					break;
			}
			//Reset graphics transform
			g.Transform = originalTransform;
		}

		/// <summary>
		/// The label text defaults to the series name; subclasses override it, for example to label
		/// a single data point.
		/// </summary>
		public virtual String GetName()
		{
			return seriesDrawing.SeriesName;
		}

		public virtual Color GetColor()
		{
			return seriesDrawing.GetMarkersPrimaryColor();
		}

		internal SeriesDrawing GetSeries()
		{
			return seriesDrawing;
		}

		internal Legend GetLegend()
		{
			return legend;
		}

		internal int GetDataPointIndex()
		{
			return datapointIndex;
		}
	}
}
