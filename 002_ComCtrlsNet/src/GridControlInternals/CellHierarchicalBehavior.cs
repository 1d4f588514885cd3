/*
 * Handles mouse and keyboard input for grid cells that can expand to show child cells. Clicking
 * the expand sign, or double-clicking a read-only cell, toggles between expanded and collapsed.
 * The multiply, plus and minus keys expand all, expand or collapse the cell.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// CellHierarchicalBehavior is used for Hierarchical Cells. Hierarchical Cells are Cells
	/// that can contain other Cells.
	/// </summary>
	public class CellHierarchicalBehavior : CellBaseBehavior
	{
		/// <summary>
		/// C'tor
		/// </summary>
		public CellHierarchicalBehavior(ICell cell) : base(cell)
		{
		}

		public override void OnMouseClick(GridPanel senderControl, MouseEventArgsCell e)
		{
			base.OnMouseClick (senderControl, e);
			
			if (_cell.CellDraw is CellHierarchicalDraw)
			{
				// The hit test uses the click point in cell coordinates, so the cell toggles only
				// when that point falls inside the hierarchical drawer's ExpandSignRect.
				if (((CellHierarchicalDraw)_cell.CellDraw).ExpandSignRect.Contains(new PointF(e.CellX, e.CellY)) &&
					_cell is ICellHierarchical)
				{
					if (((ICellHierarchical)_cell).Expanded)
						((ICellHierarchical)_cell).Collapse();
					else
						((ICellHierarchical)_cell).Expand();
					return;
				}
			}
		}

		public override void OnMouseDoubleClick(GridPanel senderControl, MouseEventArgsCell e)
		{
			// Read-only cells use double-click to toggle; editable cells keep the base
			// double-click handling.
			if (_cell.ReadOnly)
			{
				if (_cell is ICellHierarchical)
				{
					if (((ICellHierarchical)_cell).Expanded)
						((ICellHierarchical)_cell).Collapse();
					else
						((ICellHierarchical)_cell).Expand();
				}
			}
			else
			{
				base.OnMouseDoubleClick (senderControl, e);
			}
		}

		public override void OnKeyDown(GridPanel senderControl, KeyEventArgs e)
		{
			// These keys assume the cell implements ICellHierarchical; any other key goes to the
			// base handler.
			if (e.KeyCode == Keys.Multiply)
			{
				((ICellHierarchical)_cell).ExpandAll();
			}
			else if (e.KeyCode == Keys.Add || e.KeyCode == Keys.Oemplus)
			{
				((ICellHierarchical)_cell).Expand();
			}
			else if (e.KeyCode == Keys.Subtract || e.KeyCode == Keys.OemMinus)
			{
				((ICellHierarchical)_cell).Collapse();
			}
			else
			{
				base.OnKeyDown (senderControl, e);
			}
		}

		public override void OnKeyPress(GridPanel senderControl, KeyPressEventArgs e)
		{
			// Unlike in OnKeyDown, the base handler runs for every key press, including '*'.
			if (e.KeyChar == '*')
			{
				((ICellHierarchical)_cell).ExpandAll();
			}
			base.OnKeyPress (senderControl, e);
		}
	}
}
