/*
 * Drives mouse input on a grid's top header cells. A press near a column's right edge resizes the
 * column, and dragging a header that is already selected moves the selected block of columns.
 * Other presses build column selections with Ctrl, Shift or a plain click. OnMouseDown picks the
 * mode and records it in _changingWidth, _changingOrder or the inherited _creatingSelection.
 * OnMouseMove acts on that mode, and OnMouseUp finishes a move or collapses the selection before
 * it clears every mode.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ComCtrlsNet.GridControlInternals
{

    /// <summary>
    /// Implements a style behavior for the top header cells in normal mode.
    /// </summary>
  public class CellTopHeaderBaseBehavior : CellBaseBehavior
  {
    /// <summary>
    /// Set by a press within 5 units of a sizable column's right edge; while it is set, OnMouseMove
    /// resizes that column.
    /// </summary>
    protected bool		    _changingWidth = false;
    /// <summary>
    /// Offset from the press point to the right edge (width minus CellX): width 100 pressed at
    /// CellX 97 stores 3, so moving to CellX 147 sets the width to 150.
    /// </summary>
    protected float		  _startWidthChangePoint;
    /// <summary>
    /// Set by a press on a header that is already selected; it drives the drop marker in
    /// OnMouseMove and the reorder on release.
    /// </summary>
    protected bool			_changingOrder = false;

		public CellTopHeaderBaseBehavior(ICell cell) :
			base(cell)
		{
		}

    /// <summary>
    /// The template is not read, so a clone starts with every mode cleared.
    /// </summary>
    public CellTopHeaderBaseBehavior(CellTopHeaderBaseBehavior template, ICell cell):
      base(cell)
		{
		}

		///<summary>Creates a new object that is a copy of the current instance.</summary>
    public override ICellBehavior Clone(ICell cell)          
		{          
			return(new CellTopHeaderBaseBehavior(this, cell));
		}

    ///<summary>Called before a mouse-pointer enters the given cell.</summary>
		public override void OnMouseEnter(GridPanel senderControl, EventArgs e)
		{
			base.OnMouseEnter(senderControl,e);
		}

    ///<summary>Called before a mouse-pointer leaves the given cell.</summary>
		public override void OnMouseLeave(GridPanel senderControl, EventArgs e)
		{
			base.OnMouseLeave(senderControl,e);
		}
    
    ///<summary>Called for every cell under the mouse-pointer when it was moved.</summary>
		public override void OnMouseMove(GridPanel senderControl, MouseEventArgsCell e)
		{
			if (_cell.Cells != null)
			{
				if (_changingWidth)
				{
					senderControl.GridControl.Cells.Columns[_cell.Position.Column].Width = Math.Max(2, e.CellX + _startWidthChangePoint);
				}
				else if (_changingOrder)
				{
          if ((e.Button & MouseButtons.Left) == MouseButtons.Left)
          {
            Position startPos = _cell.Position;
            // The pointer is mapped to document coordinates and the row is pinned to the header
            // row, so only the column varies.
            PointF p2 = Transformations.TransformPoint(e.CellToDocumentMatrix, new PointF(e.CellX, e.CellY));
            Position currentPos = senderControl.GridControl.Cells.PositionByPoint(p2);
            currentPos.Row = startPos.Row;

					  // Clamps the target to visible columns. A point at or left of the origin, or
					  // a column before the first visible one, maps to the first visible column. A
					  // miss (-1) or a column past the last visible one maps to the last.
					  if (p2.X <= 0 || (p2.X > 0 && currentPos.Column < senderControl.GridControl.Columns.GetFirstVisibleColumnIndex(true) && currentPos.Column != -1) )
						  currentPos.Column = currentPos.Column = senderControl.GridControl.Columns.GetFirstVisibleColumnIndex(true);
					  else if (p2.X > 0 && currentPos.Column == -1 || currentPos.Column > senderControl.GridControl.Columns.GetLastVisibleColumnIndex())
						  currentPos.Column = currentPos.Column = senderControl.GridControl.Columns.GetLastVisibleColumnIndex();

            if (senderControl.GridControl.Cells.FullRange.Contains(currentPos))
            {
              RectangleF docRect = _cell.Cells.CellRectangle(currentPos);
              Point p3 = Transformations.TransformPoint(e.CellToDocumentMatrix, new Point((int) e.CellX, (int) e.CellY));

              // Refresh first erases the previous marker, then a 5-pixel line is drawn straight
              // onto the panel.
              senderControl.Refresh();
              Graphics g = senderControl.CreateGraphics();
              
              // The marker goes on the target cell's left edge when the pointer is in its left
              // half and on its right edge otherwise, matching the insertion rule in OnMouseUp.
              float x = (p3.X < docRect.Left + docRect.Width / 2 ) ? docRect.Left : docRect.Right;
              
              System.Drawing.Drawing2D.Matrix m = Transformations.GetDocumentToControlMatrix(senderControl.GetScrollPosition(), senderControl.GridControl.Zoom);
              Point[] pt = new Point[]{new Point((int) x, (int) senderControl.GridControl.Cells.Rows[startPos.Row].Top), new Point((int) x, (int) senderControl.GridControl.Cells.Rows[startPos.Row].Bottom)};
              m.TransformPoints(pt);
              using (Pen p4 = new Pen(Brushes.Black, 5))
                g.DrawLine(p4, pt[0], pt[1]);
              g.Dispose();
            }

            // Autoscrolls while the pointer is past either side of the panel, so that columns out
            // of view can be reached.
            PointF po = Transformations.TransformPoint(e.CellToControlMatrix, new PointF(e.CellX, e.CellY));
            if (po.X < 0)
              senderControl.GridControl.ScrollBySmallScroll(0, -5);
            else if (Transformations.TransformPoint(e.CellToControlMatrix, new PointF(e.CellX, e.CellY)).X > senderControl.GridControl.ScrollableArea.Width)
              senderControl.GridControl.ScrollBySmallScroll(0, 5); 
          }						
				}
				else
				{
					// While the left button is held and _creatingSelection indexes an existing
					// selection, extends the selection begun at the press from its start column to
					// the column under the pointer.
					if ((e.Button & MouseButtons.Left) == MouseButtons.Left && _creatingSelection > -1 && _creatingSelection <= senderControl.GridControl.Selections.Count - 1)
					{
						Position startPos = _cell.Position;
						Position currentPos = senderControl.GridControl.Cells.PositionByPoint(Transformations.TransformPoint(e.CellToDocumentMatrix, new PointF(e.CellX, e.CellY)));
						currentPos.Row = startPos.Row;
						if (senderControl.GridControl.Cells.FullRange.Contains(currentPos))
						{
							senderControl.GridControl.Cells.SelectColumns(senderControl.GridControl.Selections[_creatingSelection].StartPosition.Column, currentPos.Column, _creatingSelection);
							senderControl.GridControl.ScrollToDisplayRect(Rectangle.Ceiling(senderControl.GridControl.Cells.CellRectangle(currentPos)));
						}
						senderControl.GridControl.Invalidate(true);
					}

					Position pos = _cell.Position;
					IColumnInfo col = senderControl.GridControl.Cells.Columns[pos.Column];
					float w = col.Width;
					bool sizable = col.Sizable;
					// Uses the same 5-unit edge zone as OnMouseDown, and shows the split cursor
					// only when no button is pressed.
					if (e.CellX + 5 > w && sizable && e.Button == MouseButtons.None)
						_cell.Cursor = Cursors.VSplit;
					else
						_cell.Cursor = Cursors.Default;

				}
			}
		}

    ///<summary>Called if one of the mouse-buttons is pressed and the mouse-pointer is inside of the given cell. </summary>
		public override void OnMouseDown(GridPanel senderControl, MouseEventArgsCell e)
		{
			if (_cell.Cells != null)
			{
				Position pos = _cell.Position;
				GridControl gridControl = senderControl.GridControl;
				IColumnInfo col = senderControl.GridControl.Cells.Columns[pos.Column];
				float w = col.Width;
				bool sizable = col.Sizable;
				// This test comes first, so a press at the edge resizes even a selected column.
				if (e.CellX + 5 > w && sizable)
				{
					_changingWidth = true;
					_startWidthChangePoint = w - e.CellX;
				}
				else if (gridControl.Selections.Contains(_cell.Position))
					_changingOrder = true;
				else if ( (Control.ModifierKeys & Keys.Control) == Keys.Control )
				{
					// Ctrl adds this column as a new selection. If the current cell lies outside
					// every selection and is not this header, the current cell first moves to row
					// 0 and its column is selected.
					if (gridControl.StopAllEditors())
					{
						if (!gridControl.Selections.Contains(gridControl.CurrentCellPos.GetPosition()) && gridControl.CurrentCellPos.GetPosition() != pos)
						{
							gridControl.CurrentCellPos.SetPosition(new Position(0, gridControl.CurrentCellPos.GetPosition().Column), Orientations.Down, Orientations.Right, Orientations.Left);
							gridControl.Cells.SelectColumns(gridControl.CurrentCellPos.GetPosition().Column, gridControl.CurrentCellPos.GetPosition().Column, gridControl.Selections.Count);
						}
						_creatingSelection = gridControl.Selections.Count;
						gridControl.Cells.SelectColumns(pos.Column, pos.Column, _creatingSelection);
					}
				}
				else if ( (Control.ModifierKeys & Keys.Shift) == Keys.Shift )
				{
					// Shift extends the last selection to this column; with no selections, the
					// range runs from the current cell's column.
					if (gridControl.StopAllEditors())
					{
						if (gridControl.Selections.Count > 0)
						{
							_creatingSelection = gridControl.Selections.Count - 1;
							gridControl.Cells.SelectColumns(gridControl.Selections[_creatingSelection].StartPosition.Column, pos.Column, _creatingSelection);
						}
						else
						{
							_creatingSelection = gridControl.Selections.Count;
							gridControl.Cells.SelectColumns(gridControl.CurrentCellPos.GetPosition().Column, pos.Column, _creatingSelection);
						}
					}
				}
				else
				{
					// A plain press on a selected or current header only records the drag start. A
					// plain press elsewhere clears the selections, makes this header current and
					// selects its column.
					if ((gridControl.Selections.Contains(pos) || gridControl.CurrentCellPos.GetPosition() == pos) && Control.ModifierKeys == 0)
					{
						_startingDragDropPos = new PointF(e.CellX, e.CellY);

					}
					else if (!gridControl.Selections.Contains(pos) && Control.ModifierKeys == 0 && gridControl.StopAllEditors())
					{
						gridControl.Selections.Clear();
						_creatingSelection = gridControl.Selections.Count;
						gridControl.CurrentCellPos.SetPosition(new Position(pos.Row, pos.Column), Orientations.Down, Orientations.Right);
						gridControl.Cells.SelectColumns(pos.Column, pos.Column, _creatingSelection);
					}
				}
			}
		}

    ///<summary>Called if the mouse-pointer is inside of the given cell and one of the mouse-buttons is released.</summary>
		public override void OnMouseUp(GridPanel senderControl, MouseEventArgsCell e)
		{
			if (_cell.Cells != null)
			{
				GridControl gridControl = senderControl.GridControl;
				if (_changingOrder)
				{
					Position startPos = _cell.Position;
					PointF p = Transformations.TransformPoint(e.CellToDocumentMatrix, new PointF(e.CellX, e.CellY));
					Position currentPos = senderControl.GridControl.Cells.PositionByPoint(p);
					currentPos.Row = startPos.Row;

					if (p.X <= 0 || (p.X > 0 && currentPos.Column < senderControl.GridControl.Columns.GetFirstVisibleColumnIndex(true) && currentPos.Column != -1) )
						currentPos.Column = currentPos.Column = senderControl.GridControl.Columns.GetFirstVisibleColumnIndex(true);
					else if (p.X > 0 && currentPos.Column == -1 || currentPos.Column > senderControl.GridControl.Columns.GetLastVisibleColumnIndex())
						currentPos.Column = currentPos.Column = senderControl.GridControl.Columns.GetLastVisibleColumnIndex();

          // Only a target outside every selection reorders; position is the target column, plus 1
          // when the pointer is in its right half.
          if (gridControl.Cells.FullRange.Contains(currentPos) && !senderControl.GridControl.Selections.Contains(currentPos))
					{
						RectangleF docRect = _cell.Cells.CellRectangle(currentPos);
						Point p2 = Transformations.TransformPoint(e.CellToDocumentMatrix, new Point((int) e.CellX, (int) e.CellY));

						int position = (p2.X < docRect.Left + docRect.Width / 2 )  ? currentPos.Column : currentPos.Column + 1;
						IColumnInfo[] columnsold = senderControl.GridControl.Cells.Columns.ToArray();
						Range r = senderControl.GridControl.Selections[0];
						IColumnInfo[] columnsnew = new IColumnInfo[columnsold.Length];
						// Only the first selection is moved, as one block; indices to its right
						// shift left by its width once the block is removed.
						if (position > r.Left)
							position -= r.Width;

						// Copies the old columns in order, skipping the block at r.Left and
						// inserting it whole when j reaches position. Example: A B C D E with
						// block B C (Left 1, Width 2) dropped on D's right half gives position 4,
						// reduced to 2; the result is A D B C E, and columns 2 to 3 are
						// reselected.
						for (int i = 0, j = 0; i < columnsnew.Length || j < columnsnew.Length;)
						{
							if (j == position)
							{
								for (int k = 0; k < r.Width; k++)
								{
									columnsnew[j + k] = columnsold[r.Left + k];
								}
								j += r.Width;
							}
							else if (i == r.Left)
							{
								i += r.Width;
							}
							else
							{
								columnsnew[j] = columnsold[i];
								i++;
								j++;
							}
						}
						senderControl.GridControl.Cells.Columns.Sort(columnsnew);
						
            senderControl.GridControl.Selections.Clear();
						senderControl.GridControl.Cells.SelectColumns(position, position + r.Width - 1, 0);
					}
					else if (gridControl.Cells.FullRange.Contains(currentPos) && _creatingSelection < 0 && gridControl.Selections.Count > 0)
					{
            // mouse up on a selected cell: select that cell
            Position p1 = _cell.Position;
            // A release inside the selections while none is being built collapses them to this
            // header's column, but only if this header is selected and the left button was used.
            if (gridControl.Selections.Contains(p1) && e.Button == MouseButtons.Left && gridControl.BeginUpdate())
            {
              gridControl.Selections.Clear();
              p1 = gridControl.CurrentCellPos.SetPosition(p1, Orientations.Down, Orientations.Right);
              gridControl.Cells.SelectColumns(p1.Column, p1.Column, 0);
              gridControl.EndUpdate(true);
            }
					}
					senderControl.GridControl.Cells.InvalidateCells(true);
					senderControl.GridControl.Refresh();
				}
				else if (_creatingSelection >= 0)
				{
					gridControl.Selections.RemoveOverlays();
				}
				// Every release resets all three modes, whichever branch ran.
				_changingWidth = false;
				_changingOrder = false;
				_creatingSelection = -1;
			}
		}

    ///<summary>Called if a mouse-button was clicked while the mouse-pointer is inside of the given cell.</summary>
		public override void OnMouseClick(GridPanel senderControl, MouseEventArgsCell e)
		{
			base.OnMouseClick(senderControl,e);
		}

    ///<summary>Called if a mouse-button was double-clicked while the mouse-pointer is inside of the given cell.</summary>
		public override void OnMouseDoubleClick(GridPanel senderControl, MouseEventArgsCell e)
		{
			if (_cell.Cells != null)
			{
				// Width is read before the base handler runs; a double-click in the 5-unit edge
				// zone fits the column without checking Sizable.
				float oldWidth = senderControl.GridControl.Cells.Columns[_cell.Position.Column].Width;
				base.OnMouseDoubleClick(senderControl,e);
				if (e.CellX + 5 > oldWidth)
				{
					senderControl.GridControl.Cells.Columns[_cell.Position.Column].SetBestColumnWidth();
					senderControl.GridControl.Refresh();
				}
			}
		}

    ///<summary>Called before a context-menu is displayed.</summary>
    public override void OnContextMenuPopup(GridPanel senderPanel, Position mouseCellPos, ref ContextMenuEx contextMenu)
    {
      // This is a direct cast, so a Value that is not a string throws InvalidCastException.
      contextMenu.MenuItems.Add(new MenuItemEx("Generated by Cell " + (string) _cell.Value));
    }
  }
}
