/*
 * Handles mouse input on grid header cells: dragging a column's right edge resizes it, dragging an
 * already selected header moves the selected columns, dragging elsewhere selects a run of columns,
 * and a double-click on the edge fits the width. OnMouseDown chooses the mode from where the press
 * lands and stores it in the two flags. OnMouseMove acts on that mode, resizing live or drawing an
 * insertion bar and auto-scrolling. OnMouseUp performs the move and clears both flags, so they
 * hold state only between a press and its release.
 */
namespace ComCtrlsNet.GridControlInternals
{
	using System;
	using System.Windows.Forms;
	using System.Drawing;
	using System.Drawing.Drawing2D;

	public class CellHeaderBaseBehavior : CellBaseBehavior
	{
		/// <summary>
		/// Set by OnMouseDown when the press lands within 5 units of the column's right edge, and
		/// cleared in OnMouseUp.
		/// </summary>
		protected bool _changingWidth;
		/// <summary>
		/// Distance from the press point to the right edge (width minus CellX), so the edge keeps
		/// its offset from the pointer. Example: width 80 and a press at CellX 77 store 3; moving
		/// to CellX 100 then gives width 103.
		/// </summary>
		protected float _startWidthChangePoint;
		/// <summary>
		/// Set when the press lands on a header cell that is already selected; OnMouseMove then
		/// draws the drop marker and OnMouseUp moves the columns.
		/// </summary>
		protected bool _changingOrder;

		public CellHeaderBaseBehavior(ICell cell) : base(cell)
		{
		}

		public CellHeaderBaseBehavior(CellHeaderBaseBehavior template, ICell cell) : base(cell)
		{
		}
		
		public override ICellBehavior Clone(ICell cell)
		{
			return new CellHeaderBaseBehavior(this, cell);
		}

		public override void OnMouseEnter(GridPanel senderControl, EventArgs e) 
		{
			base.OnMouseEnter (senderControl, e);
		}

		public override void OnMouseLeave(GridPanel senderControl, EventArgs e) 
		{
			base.OnMouseLeave (senderControl, e);
		}

		/// <summary>
		/// Treats the ColumHeader change width dragging, grid wide row selection, changing the mouse pointer to 
		/// vers splitter when hover the separator between header columns, auto scroll.
		/// </summary>
		/// <param name="senderControl"></param>
		/// <param name="e"></param>
		public override void OnMouseMove(GridPanel senderControl, MouseEventArgsCell e) 
		{
			if (_cell.Cells != null)
			{
				PointF cellPos = new PointF(e.CellX, e.CellY);

				if (_changingWidth) 
				{
					// Math.Max keeps the width at least 2 when the pointer is dragged left past
					// the column's start.
					senderControl.GridControl.Cells.Columns[_cell.Position.Column].Width = Math.Max(2, e.CellX+_startWidthChangePoint);
				} 
				else if (_changingOrder) 
				{
					if ((e.Button & MouseButtons.Left) == MouseButtons.Left)
					{
						Position startCell = _cell.Position;
						Position endCell = senderControl.GridControl.Cells.PositionByPoint(Transformations.TransformPoint(e.CellToDocumentMatrix, new PointF(e.CellX, e.CellY)));
						// The row is forced to the header's own row, so only the pointer's
						// horizontal position picks the drop target.
						endCell.Row = startCell.Row;

						if (senderControl.GridControl.Cells.FullRange.Contains(endCell))
						{
							RectangleF cellRect = _cell.Cells.CellRectangle(endCell);
							Point point = Transformations.TransformPoint(e.CellToDocumentMatrix, new Point((int)e.CellX, (int)e.CellY));
							
							// The refresh repaints the control and so erases the previous marker
							// before the new one is drawn straight onto the control.
							senderControl.Refresh();
							Graphics drawingGraphics = senderControl.CreateGraphics();

							// The left half of the target cell puts the bar on its left edge and
							// the right half on its right edge, the same split OnMouseUp uses for
							// the insertion index.
							float xLine = point.X < cellRect.Left+cellRect.Width/2 ? cellRect.Left : cellRect.Right;
							// Row bounds are in document coordinates; this matrix maps them to
							// control pixels for the current scroll position and zoom.
							Matrix matrix = Transformations.GetDocumentToControlMatrix(senderControl.GetScrollPosition(), senderControl.GridControl.Zoom);
							Point[] drawingPoints = 
								new Point[] {
									          new Point((int)xLine, (int)senderControl.GridControl.Cells.Rows[startCell.Row].Top), 
											  new Point((int)xLine, (int)senderControl.GridControl.Cells.Rows[startCell.Row].Bottom)
											  };
							matrix.TransformPoints(drawingPoints);
							using (Pen pen = new Pen(Brushes.Black, 5)) 
							{
								drawingGraphics.DrawLine(pen, drawingPoints[0], drawingPoints[1]);
							}
							drawingGraphics.Dispose();
						}
						
						// auto scroll
						PointF pt = Transformations.TransformPoint(e.CellToControlMatrix, cellPos);
						// A pointer left of the control scrolls by a negative small step; one past
						// the scrollable width scrolls by a positive step.
						if (pt.X < 0)
						{
							senderControl.GridControl.ScrollBySmallScroll(0, -5);
						}
						else if (Transformations.TransformPoint(e.CellToControlMatrix, cellPos).X > senderControl.GridControl.ScrollableArea.Width)
						{
							senderControl.GridControl.ScrollBySmallScroll(0, 5);
						}
					}
				} 
				else 
				{
					if ((e.Button & MouseButtons.Left) == MouseButtons.Left)
					{
						Position startCell = _cell.Position;
						Position endCell = senderControl.GridControl.Cells.PositionByPoint(Transformations.TransformPoint(e.CellToDocumentMatrix, new PointF(e.CellX, e.CellY)));

						if (senderControl.GridControl.Cells.FullRange.Contains(endCell))
						{
							// Selects every column from the pressed header to the one under the
							// pointer.
							senderControl.GridControl.Cells.SelectColumns(startCell.Column, endCell.Column, 0);
							senderControl.GridControl.ScrollToDisplayRect(Rectangle.Ceiling(senderControl.GridControl.Cells.CellRectangle(endCell)));
						}
						senderControl.GridControl.Invalidate(true);
					}

					// vers. splitter mouse pointer
					float columnWidth = senderControl.GridControl.Cells.Columns[_cell.Position.Column].Width;
					// The splitter cursor shows only while no button is held, with the same 5-unit
					// edge test that OnMouseDown uses to start a resize.
					if ((e.CellX+5 > columnWidth) && (e.Button==MouseButtons.None))
					{
						_cell.Cursor = Cursors.VSplit;
					}
					else
					{
						_cell.Cursor = Cursors.Default;
					}
				}
			}
		}

		public override void OnMouseDown(GridPanel senderControl, MouseEventArgsCell e) 
		{
			if (_cell.Cells != null)
			{
				// change column width
				Position pos = _cell.Position;
				float columnWidth = senderControl.GridControl.Cells.Columns[pos.Column].Width;	
				// Example: width 80 and CellX 76 give 81 > 80, so a resize starts; CellX 75 gives
				// 80, which is not greater, so it does not.
				if (e.CellX+5 > columnWidth)
				{
					_changingWidth = true;
					_startWidthChangePoint = columnWidth-e.CellX;
				}
				// move column
				else if (senderControl.GridControl.Selections.Contains(_cell.Position))
				{
					// A press on a header inside the selection starts a move instead of selecting
					// that column alone.
					_changingOrder = true;
				}
				else
				{
					// select columns
					senderControl.GridControl.Cells.SelectColumns(pos.Column, pos.Column, _creatingSelection);
				}
			}
		}

		public override void OnMouseUp(GridPanel senderControl, MouseEventArgsCell e) 
		{
			base.OnMouseUp (senderControl, e);

			if (_cell.Cells != null)
			{
				if (_changingOrder) 
				{
					Position startCell = _cell.Position;
					Position endCell = senderControl.GridControl.Cells.PositionByPoint(Transformations.TransformPoint(e.CellToDocumentMatrix, new PointF(e.CellX, e.CellY)));

					// Dropping onto a column that is itself selected moves nothing; only the
					// refresh below runs.
					if (senderControl.GridControl.Cells.FullRange.Contains(endCell) && !senderControl.GridControl.Selections.Contains(endCell))
					{
						RectangleF cellRect = _cell.Cells.CellRectangle(endCell);
						Point point = Transformations.TransformPoint(e.CellToDocumentMatrix, new Point((int)e.CellX, (int)e.CellY));

						// Left half of the target inserts before it, right half after it.
						int newColIndex = point.X < cellRect.Left+cellRect.Width/2 ? endCell.Column : endCell.Column + 1;
						IColumnInfo[] cols = senderControl.GridControl.Cells.Columns.ToArray();
						// Only the first selection range is moved; its Left and Width give the
						// block of columns.
						Range selection = senderControl.GridControl.Selections[0];
						IColumnInfo[] sortedCols = new IColumnInfo[cols.Length];
						// Removing the block shifts later columns left by its width. Example:
						// block at 1 with width 2, dropped before column 5, gives index 3.
						if (newColIndex > selection.Left) newColIndex-=selection.Width;
						// iOld walks the old columns and jumps over the block; iReg fills the new
						// array and inserts the block once it reaches newColIndex. Example: A B C
						// D E F with block B C and index 3 gives A D E B C F.
						for (int iReg=0, iOld=0; (iReg<sortedCols.Length) || (iOld<sortedCols.Length); )
						{
							if (iReg==newColIndex)
							{
								for (int j=0; j<selection.Width; j++)
								{
									sortedCols[iReg+j] = cols[selection.Left+j];
								}
								iReg+=selection.Width;
							}
							else if (iOld==selection.Left)
							{
								iOld+=selection.Width;
							}
							else
							{
								sortedCols[iReg] = cols[iOld];
								iOld++; 
								iReg++;
							}
						}
						// Applies the new column order to the grid.
						senderControl.GridControl.Cells.Columns.Sort(sortedCols);
						// Selects the moved block again at its new place.
						senderControl.GridControl.Cells.SelectColumns(newColIndex, newColIndex+selection.Width-1, 0);
					}
					senderControl.GridControl.Refresh();
				}

				// Both flags are cleared on every release, so the next press starts with no mode
				// set.
				_changingWidth = false;
				_changingOrder = false;
			}
		}

		public override void OnMouseClick(GridPanel senderControl, MouseEventArgsCell e) 
		{
			base.OnMouseClick (senderControl, e);
		}

		/// <summary>
		/// Sets a colummns width to the longest cells text when doupble clicking on a colHeader vers separator
		/// </summary>
		/// <param name="senderControl"></param>
		/// <param name="e"></param>
		public override void OnMouseDoubleClick(GridPanel senderControl, MouseEventArgsCell e) 
		{
			if (_cell.Cells != null)
			{
				// The width is read before the base handler runs, and the edge test below uses
				// this value.
				float columnWidth = senderControl.GridControl.Cells.Columns[_cell.Position.Column].Width;	
				base.OnMouseDoubleClick (senderControl, e);
				// set colum´s width to best width
				if (e.CellX+5 > columnWidth)
				{
					// Fits the width only when the double-click hits the same 5-unit edge zone
					// that starts a resize.
					senderControl.GridControl.Cells.Columns[_cell.Position.Column].SetBestColumnWidth();

					senderControl.GridControl.Refresh();
				}
			}
		}

		public override void OnContextMenuPopup(GridPanel senderPanel, Position mouseCellPos, ref ContextMenuEx contextMenu) 
		{
			// The item text includes the cell's Value, cast to string.
			MenuItemEx item = new MenuItemEx("Generated by Cell " + (string)_cell.Value);
			contextMenu.MenuItems.Add(item);
		}
	}
}
