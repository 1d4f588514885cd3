/*
 * Carries what a cell drawer needs for one paint: the Graphics to draw on, the cell's display
 * rectangle, its cell-to-control matrix and the mouse position. All four are set once by the
 * constructor and are only read afterward.
 */
using System.Drawing;
using System.Drawing.Drawing2D;

namespace ComCtrlsNet.GridControlInternals
{
	public class DrawArgs
	{
		#region protected members

		protected Graphics _graphics;
		protected RectangleF _cellClipRect;
		protected Matrix _cellToControlMatrix;
		protected PointF _mousePosition;

		#endregion

		#region c'tors

		public DrawArgs(Graphics g, RectangleF cellDisplayRect, Matrix cellToControlTransformationMatrix, PointF mousePosition)
		{			
			_graphics = g;
			_cellClipRect = cellDisplayRect;
			_cellToControlMatrix = cellToControlTransformationMatrix;
			_mousePosition = mousePosition;
		}
		#endregion

		#region properties

		public Graphics Graphics
		{
			get { return _graphics; }
		}
		public PointF MousePosition
		{
			get { return _mousePosition; }
		}

		public RectangleF cellClipRect
		{
			get { return _cellClipRect; }
		}
		/// <summary>
		/// Returns the matrix passed in as cellToControlTransformationMatrix, under a different
		/// name.
		/// </summary>
		public Matrix CellToViewMatrix
		{
			get { return _cellToControlMatrix; }
		}
		#endregion
	}
}
