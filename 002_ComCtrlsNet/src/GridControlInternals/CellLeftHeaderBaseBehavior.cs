/*
 * Handles mouse input on a row-header cell. Dragging near the bottom edge resizes the row, and
 * clicking with Ctrl or Shift or no modifier selects rows. Dragging an already selected block
 * moves it to a new place, with a drop marker and auto-scrolling while it moves. Double-clicking
 * the bottom edge fits the row height. OnMouseDown decides which gesture starts and sets the
 * matching state. OnMouseMove acts on that state, and OnMouseUp finishes the gesture and resets
 * all of it.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using ComCtrlsNet.GridControlInternals;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// Indicates behavior of left header cell (Change row height, Selecting rows, etc.).
	/// </summary>
	public class CellLeftHeaderBaseBehavior : CellBaseBehavior
	{
		/// <summary>
		/// _changingHeight and _changingOrder mark the gesture begun in OnMouseDown.
		/// _startHeightChangePoint is the distance from the press point to the row's bottom edge,
		/// kept so the edge stays under the cursor while dragging.
		/// </summary>
		protected bool _changingHeight;
		protected float _startHeightChangePoint;
		protected bool _changingOrder;


		/// <summary>
		/// Initializes a new instance of CellLeftHeaderBaseBehavior class.
		/// </summary>
		/// <param name="cell">The cell which indicates behavior.</param>
		public CellLeftHeaderBaseBehavior(ICell cell) : base(cell)
		{
		}

		/// <summary>
		/// Initializes a new instance of CellLeftHeaderBaseBehavior class.
		/// </summary>
		/// <param name="template">The instance of CellLeftHeaderBaseBehavior class used as a template.</param>
		/// <param name="cell">The cell which indicates behavior.</param>
		public CellLeftHeaderBaseBehavior(CellLeftHeaderBaseBehavior template, ICell cell) : base(cell)
		{
		}

		public override ICellBehavior Clone(ICell cell)
		{
			return new CellLeftHeaderBaseBehavior(this, cell);
		}

		#region OnXXX methods
		public override void OnMouseEnter(GridPanel senderControl, EventArgs e)
		{
			base.OnMouseEnter(senderControl, e);
		}


		public override void OnMouseLeave(GridPanel senderControl, EventArgs e)
		{
			base.OnMouseLeave(senderControl, e);
		}

		public override void OnMouseMove(GridPanel senderControl, MouseEventArgsCell e)
		{
			if (_cell.Cells != null)
			{
				if (_changingHeight)
				{
					// Example: a row 20 high pressed at CellY 18 stores 2; moving to CellY 30 sets
					// the height to 32. The height never drops below 2.
					senderControl.GridControl.Cells.Rows[_cell.Position.Row].Height = Math.Max(2, e.CellY + _startHeightChangePoint);
					return;
				}
				if (_changingOrder)
				{
					// While a block of rows is dragged, the target row is taken in the same column
					// under the cursor, and a thick line marks where the block would be dropped.
					if((e.Button & MouseButtons.Left) == MouseButtons.Left)
					{
						Position oldPos = _cell.Position;
						Position newPos = senderControl.GridControl.Cells.PositionByPoint(
							Transformations.TransformPoint(e.CellToDocumentMatrix, new PointF(e.CellX, e.CellY)));
						newPos.Column = oldPos.Column;
						if(senderControl.GridControl.Cells.FullRange.Contains(newPos))
						{
							RectangleF newCellRect = _cell.Cells.CellRectangle(newPos);
							Point mousePointDocumentCoords = Transformations.TransformPoint(e.CellToDocumentMatrix, new 
								Point((int)e.CellX, (int)e.CellY));
							// The panel is refreshed first so the marker from the previous move is
							// erased before the new one is drawn.
							senderControl.Refresh();
							Graphics gr = senderControl.CreateGraphics();
							// The marker goes on the top edge of the target row when the cursor is
							// in its upper half, and on the bottom edge otherwise. OnMouseUp uses
							// the same rule to choose the drop index.
							float markerY = 
								(mousePointDocumentCoords.Y < (newCellRect.Top + newCellRect.Height / 2)) ? 
								newCellRect.Top : newCellRect.Bottom;
							Matrix m = Transformations.GetDocumentToControlMatrix(
								senderControl.GetScrollPosition(), 
								senderControl.GridControl.Zoom);
							Point[] pts = new Point[] 
							{
								new Point((int)senderControl.GridControl.Cells.Columns[oldPos.Column].Left, (int)markerY),
								new Point((int)senderControl.GridControl.Cells.Columns[oldPos.Column].Right, (int)markerY)
							};
							m.TransformPoints(pts);
							using(Pen p = new System.Drawing.Pen(Brushes.Black, 5))
								gr.DrawLine(p, pts[0], pts[1]);
						}
						PointF currentMousePointOnControl = Transformations.TransformPoint(e.CellToControlMatrix, new PointF(e.CellX, e.CellY));
						// When the cursor leaves the visible area above or below, the grid scrolls
						// by small steps so the drag can reach rows that are off screen.
						if(currentMousePointOnControl.Y < 0)
						{
							senderControl.GridControl.ScrollBySmallScroll(-5, 0);
						}
						else if(Transformations.TransformPoint(e.CellToControlMatrix, new PointF(e.CellX, e.CellY)).Y > senderControl.GridControl.ScrollableArea.Height)
						{
							senderControl.GridControl.ScrollBySmallScroll(5, 0);
						}
					}
					return;
				}
				// A left-button drag while a selection is being built extends that selection from
				// its start row to the row under the cursor. It then scrolls that row into view.
				if(((e.Button & MouseButtons.Left) == MouseButtons.Left)&&_creatingSelection > -1 && _creatingSelection <= 
					senderControl.GridControl.Selections.Count - 1)
				{
					Position oldPos = _cell.Position;
					Position newPos = senderControl.GridControl.Cells.PositionByPoint(
						Transformations.TransformPoint(e.CellToDocumentMatrix, new PointF(e.CellX, e.CellY)));
					newPos.Column = oldPos.Column;
					if(senderControl.GridControl.Cells.FullRange.Contains(newPos))
					{
						senderControl.GridControl.Cells.SelectRows(senderControl.GridControl.Selections[_creatingSelection].StartPosition.Row, 
							newPos.Row, _creatingSelection);
						senderControl.GridControl.ScrollToDisplayRect(Rectangle.Ceiling(
							senderControl.GridControl.Cells.CellRectangle(newPos)));
					}
					senderControl.GridControl.Invalidate(true);
				}
			
				Position pos = _cell.Position;
				IRowInfo row = senderControl.GridControl.Cells.Rows[pos.Row];
				float rowHeight = row.Height;
				bool rowCanChangeHeight = row.Sizable;
				// The split cursor appears only when no button is down, the row is sizable and the
				// cursor is within 5 units of the row's bottom edge.
				if ((e.CellY + 5)  > rowHeight && rowCanChangeHeight && e.Button == MouseButtons.None)
					_cell.Cursor = Cursors.HSplit;
				else 
					_cell.Cursor = Cursors.Default;
			}
		}


		public override void OnMouseDown(GridPanel senderControl, MouseEventArgsCell e)
		{
			if (_cell.Cells != null)
			{
				Position pos = _cell.Position;
				GridControl grid = senderControl.GridControl;
				IRowInfo row = grid.Cells.Rows[pos.Row];
				float rowHeight = row.Height;
				bool rowCanChangeHeight = row.Sizable;
				// The checks run in a fixed order: the resize zone comes first, then a press on an
				// already selected row, which starts a reorder drag without changing the
				// selection, and only then the selection modes.
				if ((e.CellY + 5)  > rowHeight)
					if (rowCanChangeHeight)
					{
						_changingHeight = true;
						_startHeightChangePoint = rowHeight - e.CellY;
						return;
					}

				if(grid.Selections.Contains(_cell.Position))
				{
					_changingOrder = true;
					return;
				}

				//If the Control modifier key was pressed add row to selection and begin selection process
				if((Control.ModifierKeys & Keys.Control)==Keys.Control)
				{
					// With Ctrl held, the current cell's row is first added as its own selection
					// if it is not already covered. This keeps the row the user started from
					// selected. The clicked row then becomes a new selection at the end of the
					// list.
					if(grid.StopAllEditors()) //any cell was successfuly saved
					{
						//Row of current cell must be selected too
						if ( !grid.Selections.Contains(grid.CurrentCellPos.GetPosition()) &&
							grid.CurrentCellPos.GetPosition() != pos)
						{
							grid.CurrentCellPos.SetPosition(new Position(
								grid.CurrentCellPos.GetPosition().Row, 0), Orientations.Right, Orientations.Down, Orientations.Up );
							grid.Cells.SelectRows(grid.CurrentCellPos.GetPosition().Row, 
								grid.CurrentCellPos.GetPosition().Row, grid.Selections.Count);
							
						}
						_creatingSelection = grid.Selections.Count;
						grid.Cells.SelectRows(pos.Row, pos.Row, _creatingSelection);
					}
				}
				else if((Control.ModifierKeys & Keys.Shift)==Keys.Shift)
				{
					if(grid.StopAllEditors()) //any cell was successfuly saved
					{
						// With Shift held, the last selection is extended from its start row to
						// the clicked row. With no selections, the range runs from the current
						// cell's row to the clicked row.
						if(grid.Selections.Count > 0)
						{
							_creatingSelection = grid.Selections.Count - 1;
							grid.Cells.SelectRows(grid.Selections[_creatingSelection].StartPosition.Row, 
								pos.Row, _creatingSelection);
						}else
						{
							_creatingSelection = grid.Selections.Count;
							grid.Cells.SelectRows(grid.CurrentCellPos.GetPosition().Row, 
								pos.Row, _creatingSelection);
						}
					}
				}
				else
				{
					if(grid.Selections.Contains(pos) ||
						grid.CurrentCellPos.GetPosition() == pos)
					{
						if(Control.ModifierKeys == Keys.None)
						{
							// This only records the press point and returns, leaving the current
							// selection untouched for a possible drag.
							_startingDragDropPos = new PointF(e.CellX, e.CellY);
							return;
						}
					}
					if((!grid.Selections.Contains(pos))&&
						(Control.ModifierKeys == Keys.None)&&
						grid.StopAllEditors())
					{
						// A plain click replaces every selection with the clicked row and moves
						// the current cell there.
						grid.Selections.Clear();
						_creatingSelection = grid.Selections.Count;
						grid.CurrentCellPos.SetPosition(new Position(pos.Row, pos.Column), Orientations.Right, Orientations.Down );
						grid.Cells.SelectRows(pos.Row, pos.Row, _creatingSelection); 

					}

				}

			}
		}


		public override void OnMouseUp(GridPanel senderControl, MouseEventArgsCell e)
		{
			if (_cell.Cells != null)
			{
				GridControl grid = senderControl.GridControl;
				if(_changingOrder)
				{
					// The drop is ignored when it lands on a selected row. The moved block is
					// always Selections[0].
					Position oldPos = _cell.Position;
					Position newPos = grid.Cells.PositionByPoint(
						Transformations.TransformPoint(e.CellToDocumentMatrix, new PointF(e.CellX, e.CellY)));
					newPos.Column = oldPos.Column;
					if(grid.Cells.FullRange.Contains(newPos) && !grid.Selections.Contains(newPos))
					{
						RectangleF newCellRect = _cell.Cells.CellRectangle(newPos);
						Point mousePointDocumentCoords = Transformations.TransformPoint(e.CellToDocumentMatrix, new 
							Point((int)e.CellX, (int)e.CellY));
						// The drop index is the target row when the cursor is in its upper half,
						// and the row after it otherwise.
						int targetRow = (mousePointDocumentCoords.Y < (newCellRect.Top + newCellRect.Height / 2f)) ? 
							newPos.Row : newPos.Row + 1;
						
						IRowInfo[] oldOrder = grid.Cells.Rows.ToArray();
						Range selRange = grid.Selections[0];
						IRowInfo[] newOrder = new IRowInfo[oldOrder.Length];
						// Because the block is taken out first, a drop index after the block's top
						// shifts up by the block height. Example: rows 0..5, block 1..2, drop
						// below row 4: index 5 becomes 3. The loop copies 0,3,4, then inserts 1,2,
						// then copies 5.
						if(targetRow > selRange.Top) targetRow -= selRange.Height;
						for(int src = 0, dest = 0;src < newOrder.Length || dest < newOrder.Length;)
						{
							if(dest == targetRow)
							{
								for(int i = 0;i < selRange.Height;i++)
									newOrder[dest+i] = oldOrder[selRange.Top+i];
								dest += selRange.Height;
							}
							else if(src == selRange.Top)
								src += selRange.Height;
							else
							{
								newOrder[dest] = oldOrder[src];		
								src++;
								dest++;
							}
						}
						// After the rows are reordered, the moved block is reselected at its new
						// rows as the only selection.
						grid.Cells.Rows.Sort(newOrder, false);
						grid.Selections.Clear();
						grid.Cells.SelectRows(targetRow, targetRow + selRange.Height - 1, 0);
					}
					grid.Cells.InvalidateCells(true);
					grid.Refresh();
				}
				else
				{
					// A plain release inside an existing selection, when no selection was being
					// built, reduces it to the clicked row alone.
					if((_creatingSelection < 0) && grid.Selections.Count > 0)
					{
						Position pos = _cell.Position;
						if(grid.Selections.Contains(pos) && e.Button == MouseButtons.Left && grid.BeginUpdate())
						{
							grid.Selections.Clear();
							pos = grid.CurrentCellPos.SetPosition(new Position(pos.Row, pos.Column), Orientations.Right, Orientations.Down);
							grid.Cells.SelectRows(pos.Row, pos.Row, 0); 
							grid.EndUpdate(true);
						}
					}
					else if(_creatingSelection >= 0)
						grid.Selections.RemoveOverlays();
				}

				// The gesture state is cleared on every release, so the next press starts fresh.
				_changingHeight = false;
				_changingOrder = false;
				_creatingSelection = -1;
			}
		}

		public override void OnMouseClick(GridPanel senderControl, MouseEventArgsCell e)
		{
			base.OnMouseClick (senderControl, e);
		}


		public override void OnMouseDoubleClick(GridPanel senderControl, MouseEventArgsCell e)
		{
			if (_cell.Cells != null)
			{
				// The row height is read before the base handler runs. A double-click within 5
				// units of the bottom edge then fits the row to its content.
				float rowHeight = senderControl.GridControl.Cells.Rows[_cell.Position.Row].Height;
				base.OnMouseDoubleClick(senderControl, e);
				if ((e.CellY + 5)  > rowHeight)
				{
					senderControl.GridControl.Cells.Rows[_cell.Position.Row].SetBestRowHeight();
					senderControl.GridControl.Refresh();
				}
			}
		}

		public override void OnContextMenuPopup(GridPanel senderPanel, Position mouseCellPos, ref ContextMenuEx contextMenu)
		{
			// Adds an item to the context menu whose label includes the cell's value.
			contextMenu.MenuItems.Add(new MenuItemEx("Generated by Cell " + (string)_cell.Value));
		}
		#endregion

	}
}
