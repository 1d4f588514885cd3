using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// A class containing additional information that is needed in order to propagate a drag event.
	/// </summary>
	public class DragEventArgsCell : System.EventArgs
	{
		#region protected members

		protected Matrix _cellToControlMatrix;
		protected Matrix _controlToCellMatrix = null;
		protected Matrix _cellToDocumentMatrix;
		protected DragDropEffects _allowedEffects;
		protected IDataObject _data;
		protected DragDropEffects _effects;
		protected int _keyState;
		protected float _cellX;
		protected float _cellY;

		#endregion		

		#region c'tors

		public DragEventArgsCell(IDataObject data, int keyState, DragDropEffects allowedEffects, DragDropEffects effects, 
								 float cellX, float cellY, Matrix cellToControlTransformationMatrix, Matrix cellToDocumentTransformationMatrix)
		{			
			_data = data;
			_keyState = keyState;
			_allowedEffects = allowedEffects;
			_effects = effects;
			_cellX = cellX;
			_cellY = cellY;
			_cellToControlMatrix = cellToControlTransformationMatrix;
			_cellToDocumentMatrix = cellToDocumentTransformationMatrix;
		}
		/// <summary>
		/// Creates an instance which is not yet initialized.
		/// </summary>
		public DragEventArgsCell(IDataObject data, int keyState, DragDropEffects allowedEffects, DragDropEffects effects)
		{			
			_data = data;
			_keyState = keyState;
			_allowedEffects = allowedEffects;
			_effects = effects;
			_cellX = 0;
			_cellY = 0;
			// Identity matrices until real ones are supplied; X and Y return cellX and cellY.
			_cellToControlMatrix = new Matrix();
			_cellToDocumentMatrix = new Matrix();
		}
		#endregion

		#region static methods

		/// <summary>
		/// Retrieves a DragEventArgsCell from the given DragEventArgs.
		/// </summary>
		public static DragEventArgsCell FromControlCoordinates(IDataObject data, int keyState, DragDropEffects allowedEffects, DragDropEffects effects, int x, int y, Matrix documentToControlTransformationMatrix, float cellLeft, float cellTop)
		{
			Matrix cellToDocumentMatrix = new Matrix();
			cellToDocumentMatrix.Translate(cellLeft,cellTop,MatrixOrder.Prepend);

			// Same instance as the argument, so the caller's document-to-control matrix is changed
			// by the Multiply below.
			Matrix cellToViewMatrix = documentToControlTransformationMatrix;
			cellToViewMatrix.Multiply(cellToDocumentMatrix,MatrixOrder.Prepend);
			
			// Cloned so inverting leaves the cell-to-control matrix that is stored in the result
			// unchanged.
			Matrix viewToCellMatrix = cellToViewMatrix.Clone();
			viewToCellMatrix.Invert();
			
			Point[] viewPoints = new Point[]{new Point(x,y)};
			viewToCellMatrix.TransformPoints(viewPoints);

			return new DragEventArgsCell(data, keyState, allowedEffects, effects, viewPoints[0].X, viewPoints[0].Y, cellToViewMatrix, cellToDocumentMatrix );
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
		public float CellX
		{
			get { return _cellX; }
		}
		public float CellY
		{
			get { return _cellY; }
		}
		public IDataObject Data
		{
			get { return _data; }
		}
		public int KeyState
		{
			get { return _keyState; }
		}
		public DragDropEffects AllowedEffects
		{
			get { return _allowedEffects; }
		}
		/// <summary>
		/// The operations to be PERFORMED by the drag and drop operation.
		/// </summary>
		public DragDropEffects Effects
		{
			get { return _effects; }
			// Handlers set this to the effect they accept; unlike the other values it can be
			// changed.
			set { _effects = value; }
		}
		public Matrix ControlToCellMatrix
		{
			get 
			{ 
				// Computed once on first access and then reused.
				if (_controlToCellMatrix == null)
				{
					_controlToCellMatrix = _cellToControlMatrix.Clone();
					_controlToCellMatrix.Invert();
				}
				return  _controlToCellMatrix; 
			}
		}
		/// <summary>
		/// The x position that should be recognized by special controls.
		/// </summary>
		public int X
		{
			get
			{
				PointF[] pts = new PointF[]{new PointF(_cellX,_cellY)};
				_cellToControlMatrix.TransformPoints(pts);
				return (int)pts[0].X;
			}
		}
		/// <summary>
		/// The y position that should be recognized by special controls.
		/// </summary>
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
