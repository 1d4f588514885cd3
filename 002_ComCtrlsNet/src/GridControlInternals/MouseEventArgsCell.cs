/*
 * Carries a mouse event to a grid cell in the cell's own coordinates. FromControlCoordinates
 * builds a translation from the cell's top-left corner and prepends it to the document-to-control
 * matrix, giving a cell-to-control matrix. It then inverts a copy of that matrix to map the
 * control-space mouse point into the cell. X and Y map the stored cell point forward again, and
 * ControlToCellMatrix computes its inverse on first use.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// A class containing additional information that is needed in order to propagate a mouse event.
	/// </summary>
	public class MouseEventArgsCell : System.EventArgs
	{
		#region protected members

		protected Matrix _cellToControlMatrix;
		protected Matrix _controlToCellMatrix = null;
		protected Matrix _cellToDocumentMatrix;
		protected MouseButtons _button;
		protected int _clicks;
		protected int _delta;
		protected float _cellX;
		protected float _cellY;

		#endregion		

		#region c'tors

		public MouseEventArgsCell(MouseButtons button, int clicks, float cellX, float cellY, int delta, Matrix cellToControlTransformationMatrix, Matrix cellToDocumentTransformationMatrix)
		{
			_button = button;
			_clicks = clicks;
			_cellX = cellX;
			_cellY = cellY;
			_delta = delta;
			_cellToControlMatrix = cellToControlTransformationMatrix;
			_cellToDocumentMatrix = cellToDocumentTransformationMatrix;
		}

		#endregion

		#region static methods

		/// <summary>
		/// Retrieves a MouseEventArgsCell from the given MouseEventArgs.
		/// </summary>
		public static MouseEventArgsCell FromControlCoordinates(MouseEventArgs e, Matrix documentToControlTransformationMatrix, float cellLeft, float cellTop)
		{
			// Button, clicks, position and wheel delta are passed through unchanged.
			return FromControlCoordinates(e.Button,e.Clicks,e.X,e.Y,e.Delta,documentToControlTransformationMatrix,
				cellLeft,cellTop);
		}

		/// <summary>
		/// Retrieves a MouseEventArgsCell from the given MouseEventArgs.
		/// </summary>
		public static MouseEventArgsCell FromControlCoordinates(MouseButtons button, int clicks, int x, int y, int delta, Matrix documentToControlTransformationMatrix, float cellLeft, float cellTop)
		{
			// Example: with an identity document matrix and the cell at (100,20), a click at
			// (130,35) becomes cell point (30,15), and X and Y give back 130 and 35.
			Matrix cellToDocumentMatrix = new Matrix();
			cellToDocumentMatrix.Translate(cellLeft,cellTop,MatrixOrder.Prepend);

			// No copy is made, so the caller's matrix object is multiplied in place and then
			// stored as CellToControlMatrix.
			Matrix cellToViewMatrix = documentToControlTransformationMatrix;
			cellToViewMatrix.Multiply(cellToDocumentMatrix,MatrixOrder.Prepend);
			
			// The inverse is taken on a clone so that the stored forward matrix stays unchanged.
			Matrix viewToCellMatrix = cellToViewMatrix.Clone();
			viewToCellMatrix.Invert();
			
			// An integer Point array is used, so the cell coordinates come out as whole numbers.
			Point[] viewPoints = new Point[]{new Point(x,y)};
			viewToCellMatrix.TransformPoints(viewPoints);

			return new MouseEventArgsCell(button, clicks, viewPoints[0].X, viewPoints[0].Y, delta, cellToViewMatrix,cellToDocumentMatrix);
		}
		#endregion

		#region properties

		public Matrix CellToControlMatrix
		{
			get { return _cellToControlMatrix; }
		}

		public Matrix CellToDocumentMatrix
		{
			get { return _cellToDocumentMatrix; }
		}
		public MouseButtons Button
		{
			get { return _button; }
		}
		public int Clicks
		{
			get { return _clicks; }
		}
		public int Delta
		{
			get { return _delta; }
		}
		public float CellX
		{
			get { return _cellX; }
		}
		public float CellY
		{
			get { return _cellY; }
		}
		public Matrix ControlToCellMatrix
		{
			get 
			{ 
				// The inverse is computed once and cached, so later changes to the cell-to-control
				// matrix are not reflected here.
				if (_controlToCellMatrix == null)
				{
					_controlToCellMatrix = _cellToControlMatrix.Clone();
					_controlToCellMatrix.Invert();
				}
				return  _controlToCellMatrix; 
			}
		}
		public int X
		{
			get
			{
				PointF[] pts = new PointF[]{new PointF(_cellX,_cellY)};
				_cellToControlMatrix.TransformPoints(pts);
				// The cast truncates the fractional part of the transformed float coordinate.
				return (int)pts[0].X;
			}
		}
		public int Y
		{
			get
			{
				PointF[] pts = new PointF[]{new PointF(_cellX,_cellY)};
				_cellToControlMatrix.TransformPoints(pts);
				return (int)pts[0].Y;
			}
		}
		#endregion
	}
}
