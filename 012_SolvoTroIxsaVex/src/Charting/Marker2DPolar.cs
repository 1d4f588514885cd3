/*
 * Polar marker built on the line marker that replaces pointXAxisZero with centerPoint after the
 * base constructor runs, so sticks run from each data point to that center.
 */
using System.Drawing;
using System.Windows.Forms;
using System.Collections;
using System.Web;

namespace SolvoTro.IxsaVex.Charting
{
	public class Marker2DPolar:Marker2DLine
	{
    public Marker2DPolar(Grid grid,
      SeriesDrawing wrapper,
      int dataPointIndex,
      PointF p,
      Marker2DLine prev,
      PointF centerPoint,
      TextPainter.LabelPosition pos,
      ArrayList markerLabelData) : base(grid,wrapper,dataPointIndex,p,prev,centerPoint.X,pos,markerLabelData) 
    {
      this.pointXAxisZero = centerPoint;
		}
	}
}
