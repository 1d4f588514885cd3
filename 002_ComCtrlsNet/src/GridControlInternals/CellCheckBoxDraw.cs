using System;
using System.Drawing;
using System.Windows.Forms;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// Draws a cell whose bool value shows as a check box in the middle of the cell.
	/// </summary>
	public class CellCheckBoxDraw : CellBaseDraw
	{
		protected const int BoxSize = 13;
		protected Rectangle _checkBoxRect = Rectangle.Empty;

		public CellCheckBoxDraw(ICell cell) : base(cell)
		{
		}

		public CellCheckBoxDraw(CellCheckBoxDraw template, ICell cell) : base(template, cell)
		{
		}

		public override ICellDraw Clone(ICell newCell)
		{
			return new CellCheckBoxDraw(this, newCell);
		}

		/// <summary>
		/// The check box in cell coordinates, as last drawn.
		/// </summary>
		public Rectangle CheckBoxRect
		{
			get { return _checkBoxRect; }
		}

		public override void DrawFace(object sender, DrawArgs da)
		{
			RectangleF r = da.cellClipRect;
			_checkBoxRect = new Rectangle((int)(r.X + r.Width / 2 - BoxSize / 2), (int)(r.Y + r.Height / 2 - BoxSize / 2), BoxSize, BoxSize);
			bool isChecked = _cell.Value is bool && (bool)_cell.Value;
			ButtonState state = isChecked ? ButtonState.Checked : ButtonState.Normal;
			if (_cell.ReadOnly)
				state |= ButtonState.Inactive;
			ControlPaint.DrawCheckBox(da.Graphics, _checkBoxRect, state | ButtonState.Flat);
		}

		public override Size EstimateSize(Graphics g)
		{
			return new Size(BoxSize + 6, BoxSize + 4);
		}
	}
}
