/*
 * Drawers for grid header cells. The header drawer paints a button-style background and no border.
 * For a column with a sorting priority it also draws an ascending or descending sign at the right
 * edge, then passes the narrowed rectangle to the base face drawing. Top headers widen the size
 * estimate further, and left headers draw only an icon with a fixed width of 15.
 */
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>Basic header cell drawer.</summary>
	public class CellHeaderBaseDraw : CellBaseDraw
	{
		public CellHeaderBaseDraw(ICell cell) : base(cell)
		{
			// Sets the read-only brush to black; the template constructor leaves the base default.
			_brushReadOnly = Brushes.Black;
		}
		public CellHeaderBaseDraw(CellHeaderBaseDraw template, ICell cell): base(cell)
		{
		}

		public override void DrawBackground(object sender, DrawArgs da)
		{
			base.DrawBackground (sender, da);
			// The button face is drawn over the base background and fills the cell rectangle
			// rounded up to whole pixels.
			ControlPaint.DrawButton(da.Graphics, Rectangle.Ceiling(da.cellClipRect), ButtonState.Normal);
		}

		public override void DrawFace(object sender, DrawArgs da)
		{
			if (_cell.Cells != null)
			{
				Position pos = _cell.Position;
				SortingFlags sortFlags = SortingFlags.None;
				int prio = 0;
				// Sort state is read from the column info only for a valid position; otherwise the
				// flags stay None and no sign is drawn.
				if (pos.IsValid())
				{
					IColumnInfo ci;
					ci = _cell.Cells.Columns[pos.Column];
					prio = ci.SortingPriority;
					sortFlags = ci.SortingFlags;
				}

				// draw sortingsign
				Size size = Size.Empty;
				Image tempImg = null;

				switch (sortFlags)
				{
					case SortingFlags.Ascending:
						// Priority 1 picks the first sign image, and priority 2 or higher picks
						// the second.
						if(prio == 1)
							tempImg = GraphicalResMan.SortAscendingSign;
						else if(prio > 1)
							tempImg = GraphicalResMan.SortAscendingSign2;
						size = tempImg.Size;
						break;
					case SortingFlags.Descending:
						if(prio == 1)
							tempImg = GraphicalResMan.SortDescendingSign;
						else if(prio > 1)
							tempImg = GraphicalResMan.SortDescendingSign2;
						size = tempImg.Size;
						break;
				}

				RectangleF r = da.cellClipRect;
				if (tempImg != null)
				{
					// The sign is right-aligned with a 3 px gap and centred on half the cell
					// height. For a cell 100 px wide at x 0 and 20 px high, with an 8x8 image, the
					// sign sits at (89, 6) and the text width shrinks by 11 to 89.
					RectangleF signClipRect = new RectangleF(da.cellClipRect.Right - size.Width - 3, da.cellClipRect.Height / 2 - size.Height / 2, size.Width, size.Height);
					da.Graphics.DrawImage(tempImg, signClipRect);
					r.Width = r.Width - (size.Width + 3);
				}
				base.DrawFace (sender, new DrawArgs(
					                       da.Graphics,
					                       r,
					                       da.CellToViewMatrix,
					                       da.MousePosition));
			}
		}

		/// <summary>
		/// Left empty, so header cells get no border beyond the button edges.
		/// </summary>
		public override void DrawBorder(object sender, DrawArgs da)
		{
		}

		public override ICellDraw Clone(ICell newCell)
		{
			return new CellHeaderBaseDraw(this, newCell);
		}

		/// <summary>
		/// Calculates the minimum bounds necessary to draw a object.
		/// </summary>
		/// <param name="g">A System.Drawing.Graphics object to measure the text.</param>
		/// <returns>A System.Drawing.Size structure that represents the minimum size necessary to draw the object.</returns>
		public override Size EstimateSize(Graphics g)
		{
			Size size = base.EstimateSize(g);
			if (_cell.Cells != null)
			{
				// A sorted column gets 10 px more width to leave room for the sign.
				if (_cell.Cells.Columns[_cell.Position.Column].SortingPriority > 0)
					size.Width = size.Width + 10;
			}
			return size;
		}
	}

	/// <summary>Drawer for top headers</summary>
	public class CellTopHeaderBaseDraw : CellHeaderBaseDraw
	{

		public CellTopHeaderBaseDraw(ICell cell) : base(cell)
		{

		}

		public CellTopHeaderBaseDraw(CellTopHeaderBaseDraw template, ICell cell): base(cell)
		{
            
		}

		public override ICellDraw Clone(ICell newCell)
		{
			return new CellTopHeaderBaseDraw(this, newCell);
		}

		/// <summary>
		/// Calculates the minimum bounds necessary to draw a object.
		/// </summary>
		/// <param name="g">A System.Drawing.Graphics object to measure the text.</param>
		/// <returns>A System.Drawing.Size structure that represents the minimum size necessary to draw the object.</returns>
		public override Size EstimateSize(Graphics g)
		{
			Size size = base.EstimateSize(g);
			if (_cell.Cells != null)
			{
				// This adds 10 px on top of the 10 the header base already added, so a sorted
				// top-header column estimates 20 px wider than the base cell estimate.
				if (_cell.Cells.Columns[_cell.Position.Column].SortingPriority > 0)
					size.Width = size.Width + 10;
			}
			return size;
		}
	}

	/// <summary>Drawer for left headers</summary>
	public class CellLeftHeaderBaseDraw : CellHeaderBaseDraw
	{
		public CellLeftHeaderBaseDraw(ICell cell) : base(cell)
		{

		}
		public CellLeftHeaderBaseDraw(CellLeftHeaderBaseDraw template, ICell cell): base(cell)
		{
		}

		public override void DrawFace(object sender, DrawArgs da)
		{
			Position pos = _cell.Position;
			
			// draw icon sign
			Image tempImg = GraphicalResMan.LeftHeaderIcon;
			Size size = tempImg.Size;
	
			RectangleF r = da.cellClipRect;
			if (tempImg != null)
			{
				// The icon uses the same placement as the sort sign: right-aligned 3 px from the
				// edge and vertically centred on the cell height.
				RectangleF signClipRect = new RectangleF(da.cellClipRect.Right - size.Width - 3, da.cellClipRect.Height / 2 - size.Height / 2, size.Width, size.Height);
				da.Graphics.DrawImage(tempImg, signClipRect);
				r.Width = r.Width - (size.Width + 3);
			}
		}

		public override ICellDraw Clone(ICell newCell)
		{
			return new CellLeftHeaderBaseDraw(this, newCell);
		}
		public override Size EstimateSize(Graphics g)
		{
			Size size = base.EstimateSize(g);
			// Only the width is fixed at 15; the height from the base estimate is kept.
			size.Width = 15;
			return size;
		}
	}
}
