/*
 * Paints one point of a line-style series: a segment into this point, a stick to pointXAxisZero,
 * or a lone symbol. The choice comes from the series flags LinesOn, SticksOn and SymbolsOn. Each
 * drawing helper discards its own exceptions.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Web;

namespace SolvoTro.IxsaVex.Charting {
	public partial class Marker2DLine : MarkerBase
	{
    private Marker2DLine previousMarker;
    private PointF startPoint;
    internal PointF pointXAxisZero;

    public override void Paint(PaintEventArgs e)
		{
			try
			{
				if(seriesDrawing.IsDataPointVisible(this.DataPoint))
				{
					// takenCareOf records whether any flag is set. SymbolsOn only sets it and
					// draws nothing here, so the fallback below runs only when all three flags are
					// off.
					bool takenCareOf = false;

					if(seriesDrawing.LinesOn)
					{
						this.DrawConnectingLine(e);
						takenCareOf = true;
					}
					if(seriesDrawing.SticksOn)
					{
						DrawStick(e);
						takenCareOf = true; // this avoids re-plotting the symbols and filling
					}
					if(seriesDrawing.SymbolsOn)
					{
						takenCareOf = true;
					}
					if(!takenCareOf)
					{	
						// With no flag set, scatter and polar markers fall back to a symbol and
						// all others to a connecting line.
						if(this is Marker2DScatter ||
							this is Marker2DPolar)
						{
							DrawSymbol(e);
						}
						else
						{
							DrawConnectingLine(e);
						}
					}
				}
			}
			catch(Exception)
			{
			}
		}

		protected void DrawConnectingLine(PaintEventArgs e)
		{
			try
			{
				Graphics g = e.Graphics;
				Line l = seriesDrawing.MarkerLine;
				// Without a previous marker the segment starts at startPoint. When the previous
				// data point is hidden, a zero-length line is drawn at this point, so no segment
				// joins the hidden point.
				if(this.previousMarker==null)
				{
          l.PaintLine(e, this.startPoint, this.Point);
				}
				else
				{
					if(seriesDrawing.IsDataPointVisible(previousMarker.DataPoint))
					{
            l.PaintLine(e, this.startPoint, this.Point);
					}
					else
					{
						l.PaintLine(e, this.Point,this.Point);
					}
				}
			}
			catch(Exception)
			{
			}
		} // end DrawConnectingLine



		protected void DrawSymbol(PaintEventArgs e)
		{
			try
			{
        this.PaintTheSymbolAt(e.Graphics, this.Point);
      }
			catch(Exception)
			{
			}
		}

		
		protected void DrawStick(PaintEventArgs e)
		{
			try
			{
				Line l = seriesDrawing.MarkerLine;
        l.PaintLine(e, this.Point, this.pointXAxisZero);
      }
			catch(Exception)
			{
			}
		}


		protected override bool ErrorBarsSupported()
		{
			return true;
		}
	}
}
