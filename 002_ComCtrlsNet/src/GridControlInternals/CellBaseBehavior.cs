/*
 * Turns mouse, keyboard, clipboard and edit events on one grid cell into changes to the owning
 * GridControl: its current cell, its list of selection ranges, scrolling, and the in-place editor.
 * A left press either arms a drag, using the press point, or starts a selection range, using its
 * index; later mouse moves extend that range or start a drag, and the release resets both. Keys
 * move the current cell or reshape range 0, and typing or double-clicking opens a CellStringEditor
 * sized to the zoomed cell. OnStopEditing writes the editor's value back, and RefreshEditor
 * reopens a live editor when the value changes elsewhere.
 */
using System;
using System.Windows.Forms;
using System.Drawing;

namespace ComCtrlsNet.GridControlInternals
{
	public class CellBaseBehavior : ICellBehavior
	{
		/// <summary>
		/// Set true by OnMouseEnter and false by OnMouseLeave; each change invalidates the panel so
		/// it can be repainted.
		/// </summary>
		public bool _mouseOverCell = false;
		protected ICell _cell;
		/// <summary>
		/// Created on the first OnStartEditing as a CellStringEditor and reused for every later
		/// edit of this cell.
		/// </summary>
		protected ICellEditor _cellEditor = null;
		/// <summary>
		/// Cell-local point of a left press on a cell that is already current or selected; Empty
		/// means no drag is pending.
		/// </summary>
		protected PointF _startingDragDropPos = PointF.Empty;
		/// <summary>
		/// Index in gc.Selections of the range a left-button drag is extending; -1 means no range
		/// is being built.
		/// </summary>
		protected int _creatingSelection = -1;

		/// <summary>
		/// Throws when cell is null, so every other member can read _cell without checking it.
		/// </summary>
		public CellBaseBehavior(ICell cell)
		{
			if (cell != null)
				_cell = cell;
			else
				throw new NullReferenceException("cell parameter is null");
		}

		/// <summary>
		/// Used by Clone to build a behavior for another cell; like the other constructor, it
		/// rejects a null cell.
		/// </summary>
		public CellBaseBehavior(CellBaseBehavior template, ICell cell)
		{
			if (cell != null)
				_cell = cell;
			else
				throw new NullReferenceException("cell parameter is null");
		}

		protected string CellText
		{
			get{return _cell.Text;}
			set{_cell.Text = value;}
		}

		public virtual ICellBehavior Clone(ICell cell)
		{
			return new CellBaseBehavior(this, cell);
		}

		#region Mouse

		public virtual void OnMouseEnter(GridPanel senderControl, EventArgs e)
		{
			_mouseOverCell = true;
			senderControl.Invalidate();
		}

		public virtual void OnMouseLeave(GridPanel senderControl, EventArgs e)
		{
			_mouseOverCell = false;
			_cell.Cursor = Cursors.Default;
			senderControl.Invalidate();
		}

		public virtual void OnMouseDown(GridPanel senderControl, MouseEventArgsCell e)
		{
			GridControl gc = senderControl.GridControl;
			Position cellPos = _cell.Position;
			// A plain right click on a cell outside the selection makes that cell current, so the
			// context menu acts on it; a right click inside the selection keeps the selection.
			if(e.Button == MouseButtons.Right && Control.ModifierKeys == Keys.None)
			{
				if(!gc.Selections.Contains(cellPos))
				{
					gc.Selections.Clear();
					gc.CurrentCellPos.SetPosition(cellPos);
				}
			}
			else if(e.Button == MouseButtons.Left)
			{
				{
					if((Control.ModifierKeys & Keys.Control) == Keys.Control)
					{
						if(gc.StopAllEditors())
						{
							// With Ctrl, the current cell is first added as its own one-cell range
							// (unless it is already selected or is the clicked cell), so it stays
							// selected next to the new range.
							if(!gc.Selections.Contains(gc.CurrentCellPos.GetPosition()) && gc.CurrentCellPos.GetPosition() != cellPos)
							{
								gc.Selections.SelectRange(new Range(gc.CurrentCellPos.GetPosition(), gc.CurrentCellPos.GetPosition()), gc.Selections.Count);
							}

							// The new range goes at index Count, the end of the list, and
							// OnMouseMove keeps extending that index while the button is held.
							_creatingSelection = gc.Selections.Count;
							senderControl.GridControl.Selections.SelectRange(new Range(cellPos, cellPos), _creatingSelection);
						}
					}
					else if((Control.ModifierKeys & Keys.Shift) == Keys.Shift)
					{
						if(gc.StopAllEditors())
						{
							// Shift re-anchors the last range: its start is kept and its end
							// becomes the clicked cell. With no ranges, a new range runs from the
							// current cell to the clicked cell.
							if(gc.Selections.Count > 0)
							{
								_creatingSelection = gc.Selections.Count-1;
								senderControl.GridControl.Selections.SelectRange(new Range(gc.Selections[_creatingSelection].StartPosition, cellPos), _creatingSelection);
							}
							else
							{
								_creatingSelection = gc.Selections.Count;
								senderControl.GridControl.Selections.SelectRange(new Range(gc.CurrentCellPos.GetPosition(), cellPos), _creatingSelection);
							}
						}
					}
					else
					{
						// A press on a cell that is already current or selected changes nothing
						// yet; it records where the press was so OnMouseMove can start a drag, and
						// OnMouseUp makes the cell current if no drag happens.
						if(gc.Selections.Contains(cellPos) || gc.CurrentCellPos.GetPosition() == cellPos)
						{
							if(Control.ModifierKeys == Keys.None)
							{
								_startingDragDropPos = new PointF(e.CellX, e.CellY);
								_creatingSelection = -1;
								return;
							}
						}
						if(!gc.Selections.Contains(cellPos) && Control.ModifierKeys == Keys.None)
						{
							gc.Selections.Clear();
							gc.CurrentCellPos.SetPosition(cellPos);
							_creatingSelection = -1;
						}
					}
				}
			}
		}

		public virtual void OnMouseMove(GridPanel senderControl, MouseEventArgsCell e)
		{
			if(_cell.Cells != null)
			{
				// Extends the range being built while the left button is down. The index is
				// checked against Count because the selection list may have been cleared since the
				// press.
				if((e.Button & MouseButtons.Left)	== MouseButtons.Left &&
					_creatingSelection >= 0	&&
					_creatingSelection < senderControl.GridControl.Selections.Count)
				{
					GridControl gc = senderControl.GridControl;
					Position cellPos = _cell.Position;
					// The pointer is given in this cell's coordinates; mapping it to document
					// coordinates finds the cell under the pointer even when it has left the cell
					// that got the press.
					Position newCurrent = senderControl.GridControl.Cells.PositionByPoint(Transformations.TransformPoint(e.CellToDocumentMatrix,new PointF(e.CellX, e.CellY)));
					if(senderControl.GridControl.Cells.FullRange.Contains(newCurrent) &&
						senderControl.GridControl.Cells[newCurrent].CanSelect)
					{
						Position sP = cellPos;
						if(_creatingSelection < gc.Selections.Count)
							sP = gc.Selections[_creatingSelection].StartPosition;
						senderControl.GridControl.Selections.SelectRange(new Range(sP, newCurrent), _creatingSelection);
						senderControl.GridControl.ScrollToDisplayRect(Rectangle.Ceiling(senderControl.GridControl.Cells.CellRectangle(newCurrent)));
					}
					senderControl.GridControl.Refresh();
					return;
				}
				// A drag starts only once the pointer leaves a DoubleClickSize box centred on it.
				// With a 4 by 4 box and a press at (10,10), a move to (11,10) gives a box from x 9
				// to 13, which holds 10, so no drag; a move to (13,10) gives x 11 to 15, which
				// does not, so OnCellDrag fires.
				if(_startingDragDropPos != Point.Empty	&&
					(e.Button & MouseButtons.Left)	== MouseButtons.Left)
				{
					PointF pt = new PointF(e.CellX - SystemInformation.DoubleClickSize.Width/2,
						e.CellY - SystemInformation.DoubleClickSize.Height/2);
					RectangleF r = new RectangleF(pt, SystemInformation.DoubleClickSize);
					if(!r.Contains(_startingDragDropPos))
					{
						// Cleared first so the drag is started only once per press.
						_startingDragDropPos = Point.Empty;
						OnCellDrag(senderControl, EventArgs.Empty);
					}
				}
			}
		}

		public virtual void OnMouseUp(GridPanel senderControl, MouseEventArgsCell e)
		{
			GridControl gc = senderControl.GridControl;
			Position cellPos = _cell.Position;

			// Acts only on a plain click that ends inside this cell: no range is being built, and
			// the release point lies between 0 and the cell's column width and row height.
			if(_creatingSelection < 0 &&
				_cell.Cells != null &&
				cellPos != Position.Empty &&
				e.CellX >= 0 && e.CellY >= 0 &&
				e.CellX < _cell.Cells.Columns[cellPos.Column].Width && e.CellY < _cell.Cells.Rows[cellPos.Row].Height)
			{
				if(gc.Selections.Count > 0)
				{
					// This finishes the deferred left click on a selected cell from OnMouseDown:
					// the selection is dropped and the cell becomes current. If the pointer moved
					// far enough to drag, the release usually falls outside the cell and this is
					// skipped.
					if(gc.Selections.Contains(cellPos) && e.Button == MouseButtons.Left)
					{
						gc.Selections.Clear();
						gc.CurrentCellPos.SetPosition(cellPos);
					}
				}
				else
				{
					gc.CurrentCellPos.SetPosition(cellPos);
				}
			}
			// Always reset, so the next press starts with no drag and no range pending.
			_startingDragDropPos = Point.Empty;
			_creatingSelection = -1;
		}

		public virtual void OnMouseClick(GridPanel senderControl, MouseEventArgsCell e)
		{}

		public virtual void OnMouseDoubleClick(GridPanel senderControl, MouseEventArgsCell e)
		{
			// Opens the editor with the cell's text and the click point in cell coordinates, so
			// the editor can use them.
			OnStartEditing(senderControl, new CellEditInitArgs(_cell.Text, new Point((int)e.CellX, (int)e.CellY), '\0'));
		}

		public virtual void OnCellDrag(GridPanel senderControl, EventArgs e)
		{}

		public virtual void OnDragOver(GridPanel senderControl, DragEventArgsCell e)
		{
			// No drop is accepted unless a subclass sets other effects.
			e.Effects = DragDropEffects.None;
		}

		public virtual void OnDragEnter(GridPanel senderControl, EventArgs e)
		{
		}

		public virtual void OnDragLeave(GridPanel senderControl, EventArgs e)
		{
		}

		public virtual void OnDragDrop(GridPanel senderControl, DragEventArgsCell e)
		{
		}

		#endregion Mouse

		#region Keyboard
        /// <summary>
        /// Grows or shrinks selection range 0 from the current cell to a moving end. The end starts
        /// at the end of the last range (or the current cell if none), is shifted by the given
        /// counts, and then keeps stepping in the same direction past hidden rows or columns. For
        /// example, current cell (2,3) with no selection and Shift+Down gives (3,3); if row 3 is
        /// hidden it becomes (4,3).
        /// </summary>
        protected void ChangeSelection(int rowsCount, int colsCount, GridControl gc)
        {
            if (_cell.Cells != null && gc != null)
            {
                Position cp;
                if (gc.Selections.Count > 0)
                    cp = gc.Selections[gc.Selections.Count - 1].EndPosition;
                else
                    cp = gc.CurrentCellPos.GetPosition();
                cp = cp.Transpose(rowsCount, colsCount);

                while (rowsCount != 0 && gc.Rows.IsIndexValid(cp.Row) && gc.Rows[cp.Row].Hidden)
                    cp.Row = cp.Row + Math.Sign(rowsCount);
                while (colsCount != 0 && gc.Columns.IsIndexValid(cp.Column) && gc.Columns[cp.Column].Hidden)
                    cp.Column = cp.Column + Math.Sign(colsCount);

                // If the target cannot be selected, nothing changes, including the scroll
                // position.
                if (gc.Cells.CanSelect(cp))
                {
                    gc.Selections.SelectRange(new Range(
                        gc.CurrentCellPos.GetPosition(),
                        cp),
                        0);
                    gc.ScrollToDisplayRect(Rectangle.Ceiling(gc.Cells.CellRectangle(cp)));
                }
            }
        }

		public virtual void OnKeyDown(GridPanel senderControl, KeyEventArgs e)
		{
			if(_cell.Cells == null)
				return;
			GridControl gc = _cell.Cells.GridControl;

			// Three groups: no modifier, Shift alone, and anything else, where only Ctrl alone is
			// handled. Keys that are not matched are left unhandled for the caller.
			if((e.KeyData & (Keys.Shift | Keys.Control | Keys.Alt)) == 0)
			{
				switch(e.KeyCode)
				{
					case Keys.Up:
						if(_cell.Cells.GridControl.Selections.Count > 0)
						{
							_cell.Cells.GridControl.Selections.Clear();
						}
						// Plain arrows, Return and Tab first drop any selection, then move the
						// current cell one step and scroll it into view.
						gc.CurrentCellPos.Transpose(-1, 0);
						gc.ScrollToDisplayRect(Rectangle.Ceiling(gc.Cells.CellRectangle(gc.CurrentCellPos.GetPosition())));
						e.Handled = true;
						break;
					case Keys.Return:
					case Keys.Down:
						if(_cell.Cells.GridControl.Selections.Count > 0)
						{
							_cell.Cells.GridControl.Selections.Clear();
						}
						gc.CurrentCellPos.Transpose(1, 0);
						gc.ScrollToDisplayRect(Rectangle.Ceiling(gc.Cells.CellRectangle(gc.CurrentCellPos.GetPosition())));
						e.Handled = true;
						break;
					case Keys.Left:
						if(_cell.Cells.GridControl.Selections.Count > 0)
						{
							_cell.Cells.GridControl.Selections.Clear();
						}
						gc.CurrentCellPos.Transpose(0, -1);
						gc.ScrollToDisplayRect(Rectangle.Ceiling(gc.Cells.CellRectangle(gc.CurrentCellPos.GetPosition())));
						e.Handled = true;
						break;
					case Keys.Tab:
					case Keys.Right:
						if(_cell.Cells.GridControl.Selections.Count > 0)
						{
							_cell.Cells.GridControl.Selections.Clear();
						}
						gc.CurrentCellPos.Transpose(0, 1);
						gc.ScrollToDisplayRect(Rectangle.Ceiling(gc.Cells.CellRectangle(gc.CurrentCellPos.GetPosition())));
						e.Handled = true;
						break;
					case Keys.PageUp:
					{
						if(gc.Selections.Count > 0)
							gc.Selections.Clear();
						// Before scrolling, takes the centre of the current cell and whether it is
						// on screen. If it was on screen, the centre is moved up by one page
						// height, so the cell at the same screen spot is chosen; a point above all
						// rows gives Row -1, which is clamped to row 0.
						RectangleF cr = gc.Cells.CellRectangle(gc.CurrentCellPos.GetPosition());
						bool checkIfOverlap = gc.IsRectVisible(Rectangle.Ceiling(cr), false);
						Position cellPos = gc.CurrentCellPos.GetPosition();
						PointF pt = new PointF(
							cr.Left + cr.Width / 2,
							cr.Top + cr.Height / 2);
						gc.ScrollByPage(-1, 0);
						if (checkIfOverlap) // if the old rect and the new visible rect overlap we need modify the point location
						{
							pt.Y = pt.Y - gc.LargeScroll.Height;
							cellPos = gc.Cells.PositionByPoint(pt);
							if (cellPos.Row == -1)
								cellPos.Row = 0;
						}
						Rectangle dvr = gc.PanelFromPosition(cellPos).VisibleDocRect;
						// The chosen position is pulled into the cells that are visible in its
						// panel after the scroll, so the new current cell is always on screen.
						Range cr2 = _cell.Cells.GetCellsInRect(dvr, false);
						cellPos = cr2.GetClosestPositionInRange(cellPos);
						gc.CurrentCellPos.SetPosition(cellPos, Orientations.Down);
						gc.ScrollToDisplayRect(Rectangle.Ceiling(gc.Cells.CellRectangle(cellPos)));
						e.Handled = true;
						break;
					}
					case Keys.PageDown:
					{
						if(gc.Selections.Count > 0)
						{
							gc.Selections.Clear();
						}
						// Mirrors PageUp, moving the point down instead: with a centre at y=250
						// and LargeScroll.Height of 200, the cell at y=450 is looked up. A point
						// past the last row is clamped to Rows.Count - 1.
						RectangleF cr = gc.Cells.CellRectangle(gc.CurrentCellPos.GetPosition());
						bool checkIfOverlap = gc.IsRectVisible(Rectangle.Ceiling(cr), false);
						Position cellPos = gc.CurrentCellPos.GetPosition();
						PointF pt = new PointF(
							cr.Left + cr.Width / 2,
							cr.Top + cr.Height / 2);
						gc.ScrollByPage(1, 0);
						if (checkIfOverlap) // if the old rect and the new visible rect overlap we need modify the point location
						{
							pt.Y = pt.Y + gc.LargeScroll.Height;
							cellPos = gc.Cells.PositionByPoint(pt);
							if (cellPos.Row == -1)
								cellPos.Row = gc.Cells.Rows.Count - 1;
						}
						Rectangle dvr = gc.PanelFromPosition(cellPos).VisibleDocRect;
						Range cr2 = _cell.Cells.GetCellsInRect(dvr, false);
						cellPos = cr2.GetClosestPositionInRange(cellPos);
						gc.CurrentCellPos.SetPosition(cellPos, Orientations.Down);
						gc.ScrollToDisplayRect(Rectangle.Ceiling(gc.Cells.CellRectangle(cellPos)));
						e.Handled = true;
						break;
					}
					case Keys.Home:
					{
						Position cellPos = _cell.Position;
						if(_cell.Cells.GridControl.Selections.Count > 0)
						{
							_cell.Cells.GridControl.Selections.Clear();
						}
						// Home goes to the first scrolling column when the cell is in the
						// scrolling area, and to column 0 when it is in the fixed columns. The
						// orientation arguments are passed to SetPosition, whose returned position
						// is what gets scrolled into view.
						if(cellPos.Column >= _cell.Cells.Columns.FixedCount)
							cellPos.Column = _cell.Cells.Columns.FixedCount;
						else
							cellPos.Column = 0;
						cellPos = gc.CurrentCellPos.SetPosition(cellPos, Orientations.Right, Orientations.Down, Orientations.Up);
						gc.EnsureVisible(cellPos);
						break;
					}
					case Keys.End:
					{
						Position cellPos = _cell.Position;
						cellPos.Column = _cell.Cells.Columns.Count - 1;
						if(_cell.Cells.GridControl.Selections.Count > 0)
						{
							_cell.Cells.GridControl.Selections.Clear();
						}
						cellPos = gc.CurrentCellPos.SetPosition(cellPos, Orientations.Left, Orientations.Down, Orientations.Up);
						gc.EnsureVisible(cellPos);
						break;
					}
					case Keys.Back:
					case Keys.Delete:
						// Clears every selected range, or only the current cell when nothing is
						// selected.
						if(gc.Selections.Count > 0)
						{
							foreach(Range range in gc.Selections)
								gc.Cells.ClearCells(range);
						}
						else
							gc.Cells[gc.CurrentCellPos.GetPosition()].Clear();
						e.Handled = true;
						break;
					case Keys.F2:
						// A null InitValue makes OnStartEditing load the cell's current Value into
						// the editor.
						OnStartEditing(senderControl, new CellEditInitArgs(null, Point.Empty, '\0'));
						e.Handled = true;
						break;
					case Keys.Apps:
						ShowContextMenu(gc, senderControl);
						e.Handled = true;
						break;
				}
			}
			else if((e.Modifiers & (Keys.Shift | Keys.Control | Keys.Alt)) == Keys.Shift)
			{
				switch(e.KeyCode)
				{
					case Keys.Up:
						ChangeSelection(-1, 0, gc);
						e.Handled = true;
						break;
					case Keys.Down:
						ChangeSelection(1, 0, gc);
						e.Handled = true;
						break;
					case Keys.Left:
						ChangeSelection(0, -1, gc);
						e.Handled = true;
						break;
					case Keys.Right:
						ChangeSelection(0, 1, gc);
						e.Handled = true;
						break;
					case Keys.Tab:
						gc.CurrentCellPos.Transpose(0, -1);
						gc.ScrollToDisplayRect(Rectangle.Ceiling(gc.Cells.CellRectangle(gc.CurrentCellPos.GetPosition())));
						e.Handled = true;
						break;
					case Keys.F10:
						ShowContextMenu(gc, senderControl);
						e.Handled = true;
						break;
				}
			}
			else//ctrl
			{
				{
					if((e.KeyData & (Keys.Shift | Keys.Control | Keys.Alt)) == Keys.Control)
					{
						switch(e.KeyCode)
						{
							case Keys.A:
								{
									// Ctrl+A replaces all ranges with one range covering the whole
									// grid.
									gc.Selections.Clear();
									gc.Selections.SelectRange(gc.Cells.FullRange, 0);
									e.Handled = true;
								}
								break;
							case Keys.Home:
							{
								// Ctrl+Home goes to the first scrolling row and column, or to 0 on
								// each axis where the cell lies in the fixed area. Ctrl+End goes
								// to the last row and column.
								Position cellPos = _cell.Position;
								if(cellPos.Row >= _cell.Cells.Rows.FixedCount)
									cellPos.Row = _cell.Cells.Rows.FixedCount;
								else
									cellPos.Row = 0;
								if(cellPos.Column >= _cell.Cells.Columns.FixedCount)
									cellPos.Column = _cell.Cells.Columns.FixedCount;
								else
									cellPos.Column = 0;
								cellPos = gc.CurrentCellPos.SetPosition(cellPos, Orientations.Right, Orientations.Down);
								gc.EnsureVisible(cellPos);
								e.Handled = true;
								break;
							}
							case Keys.End:
							{
								Position cellPos = _cell.Position;
								cellPos.Column = _cell.Cells.Columns.Count - 1;
								cellPos.Row = _cell.Cells.Rows.Count - 1;
								cellPos = gc.CurrentCellPos.SetPosition(cellPos, Orientations.Left, Orientations.Up);
								gc.EnsureVisible(cellPos);
								e.Handled = true;
								break;
							}
							// Ctrl+Left and Ctrl+Right jump to the row's first scrolling column or
							// last column, and Ctrl+Up and Ctrl+Down jump to the column's first
							// scrolling row or last row. Unlike the plain arrows, these keep the
							// current selection.
							case Keys.Left:
							{
								Position cellPos = _cell.Position;
								if(cellPos.Column >= _cell.Cells.Columns.FixedCount)
									cellPos.Column = _cell.Cells.Columns.FixedCount;
								else
									cellPos.Column = 0;
								cellPos = gc.CurrentCellPos.SetPosition(cellPos, Orientations.Right, Orientations.Down, Orientations.Up);
								gc.EnsureVisible(cellPos);
								e.Handled = true;
								break;
							}
							case Keys.Right:
							{
								Position cellPos = _cell.Position;
								cellPos.Column = _cell.Cells.Columns.Count - 1;
								cellPos = gc.CurrentCellPos.SetPosition(cellPos, Orientations.Left, Orientations.Down, Orientations.Up);
								gc.EnsureVisible(cellPos);
								e.Handled = true;
								break;
							}
							case Keys.Up:
							{
								Position cellPos = _cell.Position;
								if(cellPos.Row >= _cell.Cells.Rows.FixedCount)
									cellPos.Row = _cell.Cells.Rows.FixedCount;
								else
									cellPos.Row = 0;
								cellPos = gc.CurrentCellPos.SetPosition(cellPos, Orientations.Down, Orientations.Right, Orientations.Left);
								gc.EnsureVisible(cellPos);
								e.Handled = true;
								break;
							}
							case Keys.Down:
							{
								Position cellPos = _cell.Position;
								cellPos.Row = _cell.Cells.Rows.Count - 1;
								cellPos = gc.CurrentCellPos.SetPosition(cellPos, Orientations.Up, Orientations.Right, Orientations.Left);
								gc.EnsureVisible(cellPos);
								e.Handled = true;
								break;
							}
						}
					}
				}
			}
		}

		public virtual void OnKeyUp(GridPanel senderControl, KeyEventArgs e)
		{}

		public virtual void OnKeyPress(GridPanel senderControl, KeyPressEventArgs e)
		{
            // Only printable characters start editing, and the key pressed is passed on as the
            // editor's first character.
            if (char.IsLetterOrDigit(e.KeyChar) ||
                char.IsPunctuation(e.KeyChar) ||
                char.IsSymbol(e.KeyChar))
            {
                OnStartEditing(senderControl, new CellEditInitArgs(null, Point.Empty, e.KeyChar));
            }
		}
        #endregion Keyboard

        #region ContextMenu protected void ShowContextMenu(GridControl gc, GridPanel senderControl)
        /// <summary>
        /// Shows the grid's context menu at the bottom-right corner of the current cell. The
        /// corner, in document coordinates, is mapped to control coordinates using that cell's
        /// panel scroll position and the zoom.
        /// </summary>
        protected void ShowContextMenu(GridControl gc, GridPanel senderControl)
        {
            Position cellPos = gc.CurrentCellPos.GetPosition();
            Rectangle cr = Rectangle.Ceiling(gc.Cells.CellRectangle(cellPos));
            Point scrollPos = gc.PanelFromPosition(cellPos).GetScrollPosition();
            Point p = new Point(cr.Right, cr.Bottom);
            Point v = Transformations.TransformPoint(
                Transformations.GetDocumentToControlMatrix(scrollPos, gc.Zoom),
                p);
            gc.OnContextMenuPopup(senderControl, cellPos, v);
        }

        #endregion ContextMenu

        #region Edit
        /// <summary>
        /// Gets called by entering edit mode.
        /// </summary>
        public virtual void OnStartEditing(GridPanel ownerControl, CellEditInitArgs e)
		{
			// Read-only cells never open an editor. The BeforeCellValueEdit handler can set
			// CancelEdit to prevent the edit.
			if(_cell.ReadOnly == false)
			{
				if(ownerControl.GridControl != null)
					ownerControl.GridControl.OnBeforeCellValueEdit(_cell, e);
				if(e.CancelEdit == false)
				{
					if(_cellEditor == null)
						_cellEditor = new CellStringEditor();
					CellEditInitArgs ea = e as CellEditInitArgs;
					Position cp = _cell.Position;
					// The editor is the cell's size scaled by Zoom as a percent. For example, an
					// 80 by 20 cell at zoom 150 gives 120 by 30. Multiplying before dividing keeps
					// the integer result exact for whole-percent zooms.
					Size cs = new Size((int)_cell.Cells.Columns[cp.Column].Width, (int)_cell.Cells.Rows[cp.Row].Height);
					cs.Width = cs.Width * ownerControl.GridControl.Zoom / 100;
					cs.Height = cs.Height * ownerControl.GridControl.Zoom / 100;
					_cellEditor.SizeEditor = cs;
					if(ea != null)
						_cellEditor.Initialize(
							new CellEditInitArgs(
							ea.InitValue != null ? ea.InitValue : _cell.Value,
							ea.MousePosition,
							ea.InitKeyChar));
					else
						_cellEditor.Initialize(new CellEditInitArgs(_cell.Text, Point.Empty, '\0'));
					// IsEdited is set before StartEdit; RefreshEditor and OnSetCurrentCell rely on
					// it to know an editor is open.
					_cell.IsEdited = true;
					ownerControl.StartEdit(_cell, _cellEditor);
				}
			}
		}

		/// <summary>
		/// Gets called when finishing edit mode.
		/// </summary>
		/// <param name="e"></param>
		/// <returns>Return true if succesful, otherwise return false</returns>
		public virtual bool VerifyNewValue(VerifyValueArgs e)
		{
			// Base rule accepts any value; subclasses return false and fill ErrCaption and
			// ErrMessage to keep the editor open.
			return true;
		}

		/// <summary>
		/// Gets called by finishing edit mode.
		/// </summary>
		/// <param name="e"></param>
		public virtual void OnStopEditing(ICellEditor cellEditor, CellEditStopArgs e)
		{
			try
			{
				//find the correct grid
				GridControl gc = null;
				if(_cell.Cells != null && _cell.Cells.GridControl != null)
				{
					gc = _cell.Cells.GridControl;
				}
				if(gc != null)
				{
					bool setCurrentValue = true;
					//save new value
					e.NewValue = cellEditor.Value;

					//check if the key Escape has been pressed
					if(e.KeyCode == Keys.Escape)
					{
						// Escape discards the edit: the old value is reported and nothing is
						// written, but FinishEdit still closes the editor.
						e.NewValue = _cell.Value;
						setCurrentValue = false;
					}
					else
					{
						//check if the value has been modified
						bool sameValue;
						// Two strings are compared by content, so retyping the same text is not
						// treated as a change and raises no AfterCellValueEdit.
						if(_cell.Value is string && e.NewValue is string)
							sameValue = (string)_cell.Value == (string)e.NewValue;
						else
							sameValue = _cell.Value == e.NewValue;
						if(!sameValue)
						{
							//inform the parent that the new value is about to be modified
							VerifyValueArgs e2 = new VerifyValueArgs(e.NewValue);
							// A rejected value leaves the editor open (FinishEdit false) and shows
							// the error. NewValue is still taken from e2, so VerifyNewValue can
							// also rewrite the value it accepts.
							if(!this.VerifyNewValue(e2))
							{
								e.FinishEdit = false;
								ReportProblem(e2.ErrCaption, e2.ErrMessage);
							}
							e.NewValue = e2.NewValue;
							gc.OnAfterCellValueEdit(_cell, e);
						}
						else
						{
							setCurrentValue = false;
						}
					}

					// Only a finished edit writes the value and then moves the current cell by the
					// key that ended it: Return and Down go one row down, Up one row up, Tab one
					// column right, and Right stays.
					if(e.FinishEdit)
					{
						_cell.IsEdited = false;
						if(setCurrentValue)
							_cell.Value = e.NewValue;
						switch(e.KeyCode)
						{
							case Keys.Right:
								break;
							case Keys.Return:
								gc.CurrentCellPos.Transpose(1, 0);
								gc.EnsureVisible(gc.CurrentCellPos.GetPosition());
								break;
							case Keys.Tab:
								gc.CurrentCellPos.Transpose(0, 1);
								gc.EnsureVisible(gc.CurrentCellPos.GetPosition());
								break;
							case Keys.Down:
								gc.CurrentCellPos.Transpose(1, 0);
								gc.EnsureVisible(gc.CurrentCellPos.GetPosition());
								break;
							case Keys.Up:
								gc.CurrentCellPos.Transpose(-1, 0);
								gc.EnsureVisible(gc.CurrentCellPos.GetPosition());
								break;
						}
					}
				}
				else
					throw new Exception("_cell.Cells.GridControl reference is null");
			}
			catch(Exception err)
			{
				// Any failure, including a cell that is not attached to a grid, is shown in a
				// message box instead of being thrown to the caller.
				MessageBox.Show(err.ToString());
			}
		}

		/// <summary>
		/// Gets called when a user is standing on a cell and is modifing it via its ICell.Value property.
		/// </summary>
		public virtual void OnValueModified()
		{
			//if the cell is being edited (i.e the cell editor is open), it will be opened with the new _cell.Value
			RefreshEditor();

			// Runs after RefreshEditor, so the grid is told of the change once the open editor
			// shows the new value.
			if(_cell != null && _cell.Cells != null)
				_cell.Cells.GridControl.OnValueModified(_cell);
		}

		#endregion //Edit

		#region ContextMenu
		public virtual void OnContextMenuPopup(GridPanel senderPanel, Position mouseCellPos, ref ContextMenuEx contextMenu)
		{
			// Both items act on this cell: copy sends its text to the clipboard, and paste goes
			// through Cells.PasteData at this cell's position.
			contextMenu.MenuItems.Add(new MenuItemEx("Copy cell", new EventHandler(OnCMCopy)));
			contextMenu.MenuItems.Add(new MenuItemEx("Paste", new EventHandler(OnCMPaste)));
		}
				#endregion

		#region General
		/// <summary>
		/// Gets called when setting a new CurrentCell.
		/// </summary>
		/// <param name="setCurrent"></param>
		/// <param name="e"></param>
		public virtual void OnSetCurrentCell(bool setCurrent, System.ComponentModel.CancelEventArgs e)
		{
			//find the grid
			GridControl gc = null;
			if(_cell.Cells != null && _cell.Cells.GridControl != null)
			{
				gc = _cell.Cells.GridControl;
			}

			if(gc != null)
			{
				// Only handles this cell losing the current-cell role. An open edit is stopped
				// first; if IsEdited is still true afterwards (for example, the new value failed
				// VerifyNewValue), the change is cancelled so the user stays on the cell.
				if(!setCurrent)
				{
					if(_cell.IsEdited)
					{
						//if I switch to use the cell editors, then I will need make a call to gc.StopEdit, but the problem
						//with gc.StopEdit is that it calls OnStopEditing and pass a KeyEventArgs with Keys.Return to indicate
						//to do SetCurrentCell(...). Aparently if I modify the cell editor boundaries I would be able to solve
						//this problem with just Cell.IsEdited = false.
						_cell.Cells.GridControl.StopEdit(_cell.Position, new KeyEventArgs(Keys.None));
					}
					if(_cell.IsEdited == false)
					{
						_cell.Cells.GridControl.Selections.Clear();
					}
					else
						e.Cancel = true;
				}
			}
		}

		public virtual void ReportProblem(string errCaption, string errMessage)
		{
			MessageBox.Show(errMessage, errCaption, MessageBoxButtons.OK,
				MessageBoxIcon.Asterisk);
		}

		/// <summary>
		/// Gets called when the control needs to know the data it got to be copied to the clipboard.
		/// Return null if this cell can't provided such information.
		/// </summary>
		/// <param name="destinationType"></param>
		public virtual object GetClipboardData(Type destinationType)
		{
			// Only string is supported; any other type gets null, meaning this cell has no data
			// for it.
			if(destinationType == typeof(string))
				return _cell.Text;
			return null;
		}
		#endregion //General

		#region CopyPaste
		public void OnCMCopy(object sender, EventArgs e)
		{
			// The true argument asks the clipboard to keep the text after the application exits.
			Clipboard.SetDataObject(this.GetClipboardData(typeof(string)), true);
		}

		public void OnCMPaste(object sender, EventArgs e)
		{
			if(_cell != null)
				_cell.Cells.PasteData(_cell.Position, Clipboard.GetDataObject());
		}
		#endregion

		#region Misc
		public void RefreshEditor()
		{
			// Restarts an open editor so it shows the cell's current Value. Stopping with Escape
			// makes OnStopEditing close the editor without writing its value back, and the null
			// InitValue then loads the new value.
			if(_cell.IsEdited && _cell != null && _cell.Cells != null && _cell.Cells.IsValidPosition(_cell.Position) && _cell.Position != Position.Empty)
			{
				_cell.Cells.GridControl.StopEdit(_cell.Position, new KeyEventArgs(Keys.Escape));
				OnStartEditing(_cell.Cells.GridControl.PanelFromPosition(_cell.Position),
					new CellEditInitArgs(null, Point.Empty, '\0'));
			}
		}
		#endregion //Misc
	}
}
