using System;
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	public partial class Background
	{
		/// <summary>
		/// Paint the rectangle using the storage settings; every other FillRect comes here.
		/// </summary>
		public void FillRect( Graphics g, PointF location, SizeF size )
		{
			drawShaded = false;
			invalidateLocation = location;
			invalidateSize = size;
			fillShape = FillShape.Rect;
			boundingRect = new RectangleF( location, size );
			PaintBackground( g );
		}

		/// <summary>
		/// Fills the rectangle like FillRect (a limit band within the grid).
		/// </summary>
		public void FillRectInvalidateParent( PaintEventArgs e, PointF location, SizeF size )
		{
			FillRect( e.Graphics, location, size );
		}
	}
}
