using System;
using System.Drawing;
using System.Collections;
using System.Drawing.Drawing2D;

namespace SolvoTro.IxsaVex.Charting
{
  public partial class Marker2DPie
  {
    /// <summary>
    /// One slice: value is the data point's value, drawn from startAngle over angleSpan degrees
    /// of a pie of the radius about center. A data point without a fill of its own gets the next
    /// default colour of its legend icon (by its index - 1).
    /// </summary>
    public Marker2DPie(Grid grid, SeriesDrawing wrapper, int dataPointIndex, PointF center, float radius,
      float startAngle, float angleSpan, float value, float explodeDistance, float doughnutThickness,
      TextPainter.LabelPosition pos, ArrayList markerLabelData)
      : base(grid, wrapper, dataPointIndex, center, pos, markerLabelData)
    {
      this.pieCenter = center;
      this.pieRadius = radius;
      this.startAngle = startAngle;
      this.angleSpan = angleSpan;
      this.markerValue = value;
      this.explodeDistance = explodeDistance;
      this.doughnutThickness = doughnutThickness;
      this.piePath = new GraphicsPath();
      if (wrapper.GetDataPointMarkerFillSpecified(dataPointIndex))
        this.sliceFill = wrapper.GetDataPointMarkerFill(dataPointIndex);
      else
        this.sliceFill = new Background(0, DefaultColors.GetNextColor(dataPointIndex - 1));
    }
  }
}
