using System;
using System.Drawing;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// Draws a tree cell: the tree lines of its level, an expand sign when it has sub-items, and
	/// its text indented by its hierarchy level.
	/// </summary>
	public class CellHierarchicalDraw : CellBaseDraw
	{
		protected const int LevelIndent = 12;
		protected RectangleF _expandSignRect = RectangleF.Empty;

		public CellHierarchicalDraw(ICell cell) : base(cell)
		{
		}

		public CellHierarchicalDraw(CellHierarchicalDraw template, ICell cell) : base(template, cell)
		{
		}

		public override ICellDraw Clone(ICell newCell)
		{
			return new CellHierarchicalDraw(this, newCell);
		}

		/// <summary>
		/// The expand sign in cell coordinates, as last drawn; empty when the cell has no
		/// sub-items.
		/// </summary>
		public RectangleF ExpandSignRect
		{
			get { return _expandSignRect; }
		}

		public override void DrawFace(object sender, DrawArgs da)
		{
			ICellHierarchical cell = _cell as ICellHierarchical;
			if (cell == null)
			{
				base.DrawFace(sender, da);
				return;
			}
			RectangleF r = da.cellClipRect;
			int level = cell.HierarchyLevel;

			// Lines of the ancestors that have a later sibling run through this row.
			ICellHierarchical ancestor = cell.AncestorCell;
			for (int l = level - 1; l >= 0 && ancestor != null; l--)
			{
				if (ancestor.IsNextSibling)
					ChartHelper.DrawItemsLink(da.Graphics, new RectangleF(r.X + l * LevelIndent, r.Y, LevelIndent, r.Height));
				ancestor = ancestor.AncestorCell;
			}
			RectangleF own = new RectangleF(r.X + level * LevelIndent, r.Y, LevelIndent, r.Height);
			if (level > 0 || cell.IsNextSibling)
				ChartHelper.DrawSubitemsLink(da.Graphics, !cell.IsNextSibling, own);

			if (cell.HasSubitems)
			{
				_expandSignRect = new RectangleF(own.X + 2, r.Y + r.Height / 2 - 4, 9, 9);
				ChartHelper.DrawExpandSign(da.Graphics, _expandSignRect.Location, !cell.Expanded);
			}
			else
				_expandSignRect = RectangleF.Empty;

			float indent = (level + 1) * LevelIndent + 2;
			base.DrawFace(sender, new DrawArgs(da.Graphics, new RectangleF(r.X + indent, r.Y, Math.Max(0, r.Width - indent), r.Height), da.CellToViewMatrix, da.MousePosition));
		}

		public override Size EstimateSize(Graphics g)
		{
			Size size = base.EstimateSize(g);
			ICellHierarchical cell = _cell as ICellHierarchical;
			if (cell != null)
				size.Width += (cell.HierarchyLevel + 1) * LevelIndent + 2;
			return size;
		}
	}
}
