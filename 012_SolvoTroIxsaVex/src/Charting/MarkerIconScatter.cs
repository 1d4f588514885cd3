using System;
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for MarkerIconScatter.
	/// </summary>
	public class MarkerIconScatter : MarkerIconBase
	{
		public MarkerIconScatter(LegendObject newLegendObject) : base(newLegendObject)
		{
		}

		public override void Paint(PaintEventArgs e)
		{
			Size boxSize = legendObject.GetLegend().BoxSize;
			Point boxLocation = legendObject.GetLegend().boxLocation;
			int x = boxLocation.X; 
			int y = boxLocation.Y;
			int rightEdge = boxLocation.X + boxSize.Width;
			int bottomEdge = boxLocation.Y + boxSize.Height;
			int w = boxSize.Width;
			int h = boxSize.Height;
	
			// graphics reference
			Graphics g = e.Graphics;
			Symbol s = legendObject.GetSeries().Symbol;

			// get smallest dimension, so we can scale it down 
			// to fit into the box
			int size = Math.Min( w, h );
			// A square the size of the smaller side keeps the symbol from being stretched. It is
			// then centred in the box.
			Size scaledSize = new Size( size, size ); 

			s.Paint( e, new Rectangle( new Point( x + (w - size) / 2, y + (h - size)/2), scaledSize ) ); 

		}
	}
}
