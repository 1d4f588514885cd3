/*
 * Adapts a prebuilt 3D scene, held in rect3DOverall, to the 2D visual-object interface. Painting,
 * hit testing and image-map output all delegate to that scene, and the Grid is used to turn a hit
 * into chart terms. The two hit tests split hits by the owner's type: cage markers report the
 * grid's Cage, and every other owner is treated as a data marker.
 */
using System.Drawing;
using System.Windows.Forms;
using System.Web.UI;
using SolvoTro.IxsaVex;
using SolvoTro.IxsaVex.Engine3D;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for VisualGridObject3D.
	/// </summary>
	public class VisualGridObject3D: VisualGridObject
	{
		private Grid grid=null;
		private Rect3D rect3DOverall=null;
		private Transform3DAutoSpecificView transformer=null;

		public VisualGridObject3D(Grid grid, Transform3DAutoSpecificView transformer, Rect3D rect3DOverall)
		{
			this.grid=grid;
			this.transformer= transformer;
			this.rect3DOverall= rect3DOverall;
		}

		#region VisualGridObject implementation
		public override void Paint(PaintEventArgs e)
		{
			if(this.IsVisible)
			{
				Graphics g = e.Graphics;
				
				rect3DOverall.Render(g);
			}
		}

		public override bool IsPointInObject(System.Drawing.Point p, ChartMouseEventArgs chartArgs)
		{
			bool result = false;
			PointF dPt = (PointF) p;

			// A null result means the point hit nothing, so false is returned and chartArgs is
			// left untouched.
			var hitResult = this.rect3DOverall.HitTest(ref dPt);
			if(hitResult!=null)
			{
				if(hitResult.Owner is Marker3DCageHugged || hitResult.Owner is Marker3DCageHugger)
				{
					result=true;
					chartArgs.Sender = grid.Cage;
					chartArgs.SenderType = chartArgs.Sender.GetType();
				}
			}
			return result;
		}
		public override bool IsPointInObject(System.Drawing.Point p, MarkerMouseEventArgs markerArgs)
		{
			bool result = false;
			PointF dPt = (PointF) p;

			var hitResult = this.rect3DOverall.HitTest(ref dPt);
			if(hitResult!=null)
			{
				// This is the complement of the chart test: a cage-marker hit returns false here,
				// so one click is never reported as both the cage and a data point.
				if (!(hitResult.Owner is Marker3DCageHugged || hitResult.Owner is Marker3DCageHugger))
				{
					result = true;
					var dataPointResult = hitResult.Owner as Marker3DFig;
					markerArgs.DataPoint = dataPointResult.DataPoint;
					markerArgs.SeriesDrawing = dataPointResult.SeriesDrawing;
					
					// Only symbol markers fill the symbol points; the 3D view point is truncated,
					// so a view point of (12.7, 40.2) becomes GridSymbolPoint (12, 40) before
					// GridToChartCoords maps it into chart coordinates.
					if(hitResult.Owner is Marker3DSymbol)
					{
						//Get location in 3D
						var fPtSymbol3D= (hitResult.Owner as Marker3DSymbol).GetSpot3DSymbol().GetPointSymbolView();
						
						//Get location in 2D (flattened chart)
						markerArgs.GridSymbolPoint = new Point((int)fPtSymbol3D.X, (int)fPtSymbol3D.Y);
						
						//Get location in Rendering
						markerArgs.ChartSymbolPoint = grid.GridToChartCoords(markerArgs.GridSymbolPoint);
					}
				}
			}
			return result;
		}

		public override void WriteImageMapInfo(HtmlTextWriter output)
		{
			var miContext = new ImageMapContext(grid, output, this);
			this.rect3DOverall.WriteImageMap(miContext);
		}
		#endregion
	}
}
