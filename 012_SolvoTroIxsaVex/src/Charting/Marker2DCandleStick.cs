/*
 * Two price markers whose base point is the high value: a candlestick with a box between open and
 * close, and a high-low bar with side ticks. Both draw a vertical line from low to high with the
 * series MarkerLine. Both hit-test against a rectangle running from high down to low, which also
 * becomes the image-map area. Painting errors are discarded, leaving the marker unpainted.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Collections;
using System.Web;

namespace SolvoTro.IxsaVex.Charting
{
  public class Marker2DCandleStick:MarkerBase
  {
    PointF pointLow;
    PointF pointOpen;
    PointF pointClose;
    RectangleF rectBox = new RectangleF();//x position and rectangle height information

    RectangleF rectHitTest = new RectangleF();

    public Marker2DCandleStick(Grid grid,
      SeriesDrawing wrapper,
      int dataPointIndex,
      PointF high,
      PointF low,
      PointF open,
      PointF close,
      TextPainter.LabelPosition pos,
      ArrayList markerLabelData) : base(grid,wrapper,dataPointIndex,high,pos,markerLabelData) 
    {
      this.pointLow = low;
      this.pointOpen = open;
      this.pointClose = close;

      rectBox.X = pointOpen.X-seriesDrawing.propCandleStickBoxWidth/2;
      rectBox.Width = (float)seriesDrawing.CandleStickBoxWidth;

      // Y and height come from the smaller and larger of open and close, so the height is never
      // negative, e.g. open.Y 120 and close.Y 80 give Y 80 and height 40.
      rectBox.Y = (float)Math.Min(pointOpen.Y, pointClose.Y);
      rectBox.Height = (float)Math.Max(pointOpen.Y, pointClose.Y) - rectBox.Y;

      // The hit rectangle is centered on the high point and runs down to low, so it covers the
      // whole wick, not just the box.
      this.rectHitTest.X = high.X - seriesDrawing.CandleStickBoxWidth/2;
      this.rectHitTest.Y = high.Y;
      this.rectHitTest.Width = seriesDrawing.CandleStickBoxWidth;
      this.rectHitTest.Height = low.Y - high.Y;
      // Equal open and close would give a zero-height box; height 1 keeps it visible as a thin
      // bar. The hit rectangle is already set and is not affected.
      if(0 == rectBox.Height)
      {
        rectBox.Height = 1;
      }
    }

    public override void Paint(PaintEventArgs e)
    {
      try
      {
        Graphics g = e.Graphics;
        Line l = seriesDrawing.MarkerLine;

        if(seriesDrawing.IsDataPointVisible(this.DataPoint))
        {
          // The wick goes first so the box filled next covers its middle section.
          l.PaintLine(e,pointLow,this.Point);
          // In screen coordinates a smaller Y is higher, so a close at or above the open gets
          // ColorCloseHigher; equal values fall here too.
          if(pointClose.Y <= pointOpen.Y)
          {
            using(Brush b = new SolidBrush(seriesDrawing.ColorCloseHigher))
            {
              g.FillRectangle(b,rectBox);
            }
          }
          else
          {
            using(Brush b = new SolidBrush(seriesDrawing.ColorCloseLower))
            {
              g.FillRectangle(b,rectBox);
            }
          }

          // The outline comes after the fill so the fill cannot hide it.
          l.PaintRect(e, rectBox);
        }

      }
      catch(Exception)
      {
      }
    }

    public override bool IsPointInObject(Point p)
    {
      bool ret = false;

      if(seriesDrawing.IsDataPointVisible(this.DataPoint))
      {
        ret = rectHitTest.Contains(p);
      }
      return ret;
    }

    // Override the default behavior for the candlestick marker
    public override void WriteImageMapInfo(System.Web.UI.HtmlTextWriter output)
    {
      Rectangle rect = new Rectangle((int)rectHitTest.X, (int)rectHitTest.Y, (int)rectHitTest.Width, (int)rectHitTest.Height);
      WriteImageMapRect(this.grid, output, rect, GetUrl(this.DataPoint), GetLabel(this.DataPoint), GetExtraString(this.DataPoint));
    }
  }

  public class Marker2DHighLow:MarkerBase
  {
    private PointF pointLow;
    private PointF pointOpen;
    private PointF pointClose;
    private bool hasOpen;
    private bool hasClose;

    private RectangleF rectHitTest = new RectangleF();

    public Marker2DHighLow(Grid grid,
      SeriesDrawing wrapper,
      int dataPointIndex,
      PointF high,
      PointF low,
      PointF open,
      PointF close,
      bool hasOpenComp,
      bool hasCloseComp,
      TextPainter.LabelPosition pos,
      ArrayList markerLabelData) : base(grid,wrapper,dataPointIndex,high,pos,markerLabelData) 
    {
      this.pointLow = low;
      this.pointOpen = open;
      this.pointClose = close;
      this.hasOpen = hasOpenComp;
      this.hasClose = hasCloseComp;

      int width = 2;
      // The hit width is the widest tick width, never less than 2. For example, widths 3, 5, 4 and
      // 2 give 5; since width is an int, 5/2 is 2, so the rectangle starts 2 px left of high.X.
      width = Math.Max(width,wrapper.TickWidthHigh);
      width = Math.Max(width,wrapper.TickWidthLow);
      width = Math.Max(width,wrapper.TickWidthOpen);
      width = Math.Max(width,wrapper.TickWidthClose);

      this.rectHitTest.X = high.X - width/2;
      this.rectHitTest.Y = high.Y;
      this.rectHitTest.Width = width;
      this.rectHitTest.Height = low.Y - high.Y;
    }

    public override void Paint(PaintEventArgs e)
    {
      try
      {
        Graphics g = e.Graphics;
        Line l = seriesDrawing.MarkerLine;
        if(seriesDrawing.IsDataPointVisible(this.DataPoint))
        {
          //draw line to low tick
          l.PaintLine(e,pointLow,this.Point);

          // start and end are reused for every tick, and each tick sets all four coordinates
          // before painting.
          PointF start = new PointF();
          PointF end = new PointF();

          //draw low tick
          start.X = pointLow.X-seriesDrawing.TickWidthLow;
          start.Y = pointLow.Y;
          end.X = pointLow.X+seriesDrawing.TickWidthLow;
          end.Y = pointLow.Y;
          l.PaintLine(e,start,end);

          //draw high tick
          start.X = Point.X-seriesDrawing.TickWidthHigh;
          start.Y = Point.Y;
          end.X = Point.X+seriesDrawing.TickWidthHigh;
          end.Y = Point.Y;
          l.PaintLine(e,start,end);

          // Open and close ticks are optional and each stays on its own side: open on the left,
          // close on the right.
          if(this.hasOpen)
          {
            //draw open tick
            start.X = pointOpen.X-seriesDrawing.TickWidthOpen;
            start.Y = pointOpen.Y;
            end.X = pointOpen.X; //use midpoint of open so close starts half way on open
            end.Y = pointOpen.Y;
            l.PaintLine(e,start,end);
          }

          if(this.hasClose)
          {
            //draw close tick
            start.X = pointClose.X;
            start.Y = pointClose.Y;
            end.X = pointClose.X+seriesDrawing.TickWidthClose;
            end.Y = pointClose.Y;
            l.PaintLine(e,start,end);
          }
        }
      }
      catch(Exception)
      {
      }
    }

    public override bool IsPointInObject(Point p)
    {
      bool ret = false;

      if(seriesDrawing.IsDataPointVisible(this.DataPoint))
      {
        ret = this.rectHitTest.Contains(p);
      }
      return ret;
    }

    // Override the default behavior for the HighLow marker
    public override void WriteImageMapInfo(System.Web.UI.HtmlTextWriter output)
    {
      Rectangle rect = new Rectangle((int)rectHitTest.X, (int)rectHitTest.Y, (int)rectHitTest.Width, (int)rectHitTest.Height);
      WriteImageMapRect(this.grid, output, rect, GetUrl(this.DataPoint), GetLabel(this.DataPoint), GetExtraString(this.DataPoint));
    }
  }
}
