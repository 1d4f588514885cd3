using System;
using System.Drawing;
using System.Windows.Forms;
using System.Web;
using System.Drawing.Drawing2D;
using SolvoTro;

namespace SolvoTro.IxsaVex.Charting {
  public partial class Marker2DPie : MarkerBase
  {

    Rectangle pieRect;
    float pieRadius;
    PointF pieCenter;
    float startAngle; // from 0.0 to 360.0
    float angleSpan; // from 0.0 to 360.0
    float markerValue; // actual value that was represented as the angle

    float explodeDistance; // how far from pie to move the wedge

    float doughnutThickness; // thickness from outside to inside - used for doughnut charts

    Background sliceFill; // background for fill photo or color

    float centerAngle; // angle through the Center of the slice

    GraphicsPath piePath;

    public override PointF GetSymbolPoint()
    {
      // Pie slices have no symbol; (0,0) is also the empty point, so PaintTheSymbolAt skips it.
      return new Point(0,0);
    }

    public override void Paint(PaintEventArgs e)
    {
      try
      {
        Graphics g = e.Graphics;

        if (!seriesDrawing.IsDataPointVisible(this.DataPoint))
          return;

        // Diameter of the inner hole: the outer radius minus the ring thickness, doubled. For
        // example a radius of 100 with a thickness of 30 gives 140.
        float doughnutRadius = 2 * (pieRadius - doughnutThickness);
        Rectangle doughnutRect = new Rectangle((int)(pieCenter.X - doughnutRadius / 2.0),
          (int)(pieCenter.Y - doughnutRadius / 2.0),
          (int)doughnutRadius,
          (int)doughnutRadius);

        float explodeXOffset = 0.0f;
        float explodeYOffset = 0.0f;
        // Degrees to radians; GDI+ angles run clockwise from the positive X axis, which matches
        // cos/sin with screen Y pointing down.
        centerAngle = (startAngle + (angleSpan / 2.0f)) * 3.1415927f / 180.0f; // center angle in radians

        if (explodeDistance > 0.0f)
        {
          // An exploded slice is pushed outward along its center angle, and the hole moves with
          // it.
          explodeXOffset = (float)System.Math.Cos(centerAngle) * explodeDistance;
          explodeYOffset = (float)System.Math.Sin(centerAngle) * explodeDistance;
        }
        else
        {
          explodeXOffset = 0.0f;
          explodeYOffset = 0.0f;
        }

        pieRect.X = (int)(pieCenter.X - pieRadius + explodeXOffset);
        pieRect.Y = (int)(pieCenter.Y - pieRadius + explodeYOffset);
        pieRect.Width = (int)(pieRadius * 2.0);
        pieRect.Height = (int)(pieRadius * 2.0);

        // the pie path is created to do the hit testing ( pathPoints method can be used to get the outline around it)
        piePath.Reset();
        piePath.StartFigure();
        piePath.AddPie(pieRect, startAngle, angleSpan);
        piePath.CloseFigure();
        //End of create path

        // for the Center of the pie, remove the circle with the radius of doughnutThickness
        Region previousClip = g.Clip;
        GraphicsPath graphicsPath = new GraphicsPath();
        Region pieHoleRegion = null;
        // When the thickness reaches the radius there is no hole, and the region is left empty so
        // no clip is applied.
        if (doughnutThickness < pieRadius)
        {
          graphicsPath.AddEllipse(doughnutRect.X + explodeXOffset,
            doughnutRect.Y + explodeYOffset,
            (float)doughnutRect.Width,
            (float)doughnutRect.Height);
          pieHoleRegion = new Region(graphicsPath);
          graphicsPath.Reset();
        }
        else
        {
          pieHoleRegion = new Region();
          pieHoleRegion.MakeEmpty();
        }
        if (pieHoleRegion != null && !pieHoleRegion.IsEmpty(g))
        {
          // Excluding the hole from the clip lets the full pie fill draw as a ring.
          g.SetClip(pieHoleRegion, CombineMode.Exclude);

        }


        sliceFill.FillPie(e, pieRect, startAngle, angleSpan);
        if (seriesDrawing.MarkerOutlineEnabled)
        {
          seriesDrawing.MarkerOutline.PaintPie(e, pieRect, startAngle, angleSpan);
        }

        // Draw pie line for outside pie labels
        if (seriesDrawing.PieLabelLocation == PieLabelLocation.Outside)
        {
          PointF insideLineEndPoint = new PointF(0, 0);
          PointF outsideLineEndPoint = new PointF(0, 0);
          float lineEndPointRadius = pieRadius;
          if (explodeDistance > 0.0f)
            lineEndPointRadius += explodeDistance;

          insideLineEndPoint = this.TransformPoint(centerAngle, lineEndPointRadius); // take user value for length in percent and transform, add radius
          // The leader line length is a percentage of the radius; for example 20 with a radius of
          // 100 adds 20 pixels.
          float outsideLineEndPointRadius = lineEndPointRadius + seriesDrawing.PieLabelLineLength / 100.0f * pieRadius;
          outsideLineEndPoint = this.TransformPoint(centerAngle, outsideLineEndPointRadius); // take user value for length in percent and transform
          using (Pen p = new Pen(Color.Black, 1))
          {
            g.DrawLine(p, insideLineEndPoint, outsideLineEndPoint);
          }
        }

        // The clip is restored only when it was changed above.
        if (!pieHoleRegion.IsEmpty(g))
        {
          g.SetClip(previousClip, CombineMode.Replace);
        }
      }
      catch (Exception)
      {
      }
    }

    public override bool IsPointInObject(Point p)
    {
      bool ret = false;

      if (seriesDrawing.IsDataPointVisible(this.DataPoint))
      {
        ret = this.piePath.IsVisible(p);
      }
      return ret;
    }

    public override bool IsPointInObject(Point p, MarkerMouseEventArgs markerArgs)
    {
      bool ret = this.IsPointInObject(p);

      if (ret && this.grid != null)
      {
        Point gridPoint = this.grid.ChartToGridCoords(p);

        PointF symbolPoint = this.GetSymbolPoint();
        Point chartSymbol = new Point((int)symbolPoint.X, (int)symbolPoint.Y);
        Point gridSymbol = this.grid.ChartToGridCoords(chartSymbol);

        markerArgs.DataPoint = this.DataPoint;
        markerArgs.SeriesDrawing = this.seriesDrawing;
        markerArgs.ChartSymbolPoint = chartSymbol;
        markerArgs.GridPoint = gridPoint;
        markerArgs.GridSymbolPoint = gridSymbol;
        markerArgs.AxisValues.YValue = this.markerValue;
      }
      return ret;
    }

    // Takes the text offset (for consistency with the base class) as an argument for pie charts...
    // Isn't used unless (textOffset!=0)
    protected PointF GetMarkerLabelPoint(float textOffset)
    {
      PointF ret = new PointF(0, 0);
      float labelRadius = pieRadius; // position of labels is a function of pie type and style

      if (seriesDrawing.PieLabelLocation == PieLabelLocation.Inside)
      {
        if (doughnutThickness < pieRadius)
        {
          // Inside labels sit at the middle of the doughnut ring, or at 66% of the radius on a
          // solid pie.
          labelRadius -= doughnutThickness / 2.0f; // middle of the thickness
        }
        else
        {
          labelRadius = labelRadius * 0.66f; // move in just a bit
        }
      }
      else
      {
        labelRadius += (seriesDrawing.PieLabelLineLength / 100.0f) * labelRadius + seriesDrawing.MarkerLabelGap;
      }
      if (explodeDistance > 0.0f)
        labelRadius += explodeDistance;

      // text offset to allow it to be moved slightly if we need to center on it rather than stick it right next to the pie center.
      ret = this.TransformPoint(centerAngle, (labelRadius + textOffset));

      return ret;
    }

    public override void PaintLabels(PaintEventArgs e)
    {
      if (seriesDrawing.IsDataPointVisible(this.DataPoint))
      {
        string label = GetLabel(this.DataPoint);

        float labelOffset = 0.0f;

        bool centerLabel = false;
        // A slice whose share is at or below the threshold percent, with outside labels, gets a
        // radial label pushed out by half its width.
        if (seriesDrawing.PieLabelThreshold >= (this.angleSpan / 360.0f) * 100.0f &&
          seriesDrawing.PieLabelLocation == PieLabelLocation.Outside)
        {
          centerLabel = true;

          SizeF s = e.Graphics.MeasureString(label, seriesDrawing.MarkerLabelProperties.Font);

          labelOffset = s.Width / 2.0f;
        }
        PointF p = this.GetMarkerLabelPoint(labelOffset); // pass the offset to make it step outwards by half the with

        TextPainter.LabelPosition lPos = this.labelPos; // start with default
        float angle = this.centerAngle * 180.0f / 3.1415927f; // centerAngle is in radians 

        // The center angle can leave [0,360) when the start plus half the span wraps around; this
        // brings it back into range.
        if (angle < 0.0f)
          angle = 360.0f + angle;
        else if (angle >= 360.0f)
          angle = angle - 360.0f;


        if (seriesDrawing.PieLabelLocation == PieLabelLocation.Outside && centerLabel == false)
        {
          // Outside labels are aligned away from the pie by sector: right, bottom, left, then top,
          // in 60/60/120/60-degree bands.
          if (angle >= 0.0f && angle < 60.0f ||
            angle >= 300.0f && angle < 360.0f)
          {
            lPos = TextPainter.LabelPosition.Right;
          }
          else if (angle >= 60.0f && angle < 120.0f)
          {
            lPos = TextPainter.LabelPosition.Bottom;
          }
          else if (angle >= 120.0f && angle < 240.0f)
          {
            lPos = TextPainter.LabelPosition.Left;
          }
          else if (angle >= 240.0f && angle < 300.0f)
          {
            lPos = TextPainter.LabelPosition.Top;
          }
        }
        if (seriesDrawing.PieLabelLocation == PieLabelLocation.Outside)
        {
          if (centerLabel)
          {
            // Left-side radial labels are turned by 180 degrees so the text is never upside down.
            if (angle > 90.0f && angle <= 270.0f)
            {
              angle = angle - 180;
            }
            seriesDrawing.MarkerLabelProperties.RotateAngle = angle;
          }
          else
          {
            // Rotation is reset here because the label properties are shared by every slice in the
            // series.
            seriesDrawing.MarkerLabelProperties.RotateAngle = 0.0f;
          }
        }
        seriesDrawing.MarkerLabelProperties.AutoSetAlignment(lPos);
        seriesDrawing.MarkerLabelProperties.DrawString(e, label, p);
      }
    }

    //override what the user may want to be the default value
    //for this marker
    public override string GetMarkerLabel(int dataPoint)
    {
			string ret ="";

			object retObj = this.seriesDrawing.GetUserMarkerLabel(dataPoint);
			if(retObj!=null)
			{
				ret = retObj.ToString();
			}

			if(ret.Length>0)
			{
				return ret;
			}

        // labelData is read as item 0 for the value text and item 1 for the percent text; with
        // fewer than two items the label is empty.
        if(this.labelData==null || this.labelData.Count<2)
        {
            return ret;
        }

        if(this.seriesDrawing.PieUnits==PieUnits.Percent)
        {
            // This cast throws if the item is not a string.
            ret = (string)this.labelData[1];
        }
        else
        {
            ret = (string) this.labelData[0];
        }
	    
        return ret;
    } // end GetMarkerLabel

    // This operates by transforming an angle in radians into a point
    // relative to the center of the pie using the sine and cosine.   
    public PointF TransformPoint(float angle, float radius)
    {
      PointF ret = new PointF(0, 0);

      try
      {
        float cos = (float)System.Math.Cos(angle);
        float sin = (float)System.Math.Sin(angle);

        ret.X = pieCenter.X + (cos * radius);
        ret.Y = pieCenter.Y + (sin * radius);
      }
      catch (Exception)
      {
      }

      return ret;
    }

    // Override the default behavior for the pie marker
    public override void WriteImageMapInfo(System.Web.UI.HtmlTextWriter output)
    {
      // The image map polygon comes from the path points as they stood at the last paint.
      WriteImageMapPoly(this.grid, output, this.piePath.PathPoints, GetUrl(this.DataPoint), GetLabel(this.DataPoint), GetExtraString(this.DataPoint));
    }
  }
}
