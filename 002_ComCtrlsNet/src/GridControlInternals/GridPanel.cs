/*
 * Renders a scrolled, zoomed view of the owning GridControl's cells and turns Windows Forms mouse,
 * drag and keyboard input on this control into cell-level calls on that GridControl. Every input
 * handler maps control coordinates to document coordinates through Transformations matrices built
 * from GetScrollPosition and the grid's Zoom, then PositionByPoint and a FullRange check find the
 * cell. Painting first repositions active cell editors, lets the GridControl paint, and then draws
 * visible cells, selection overlays and the current-cell frame. The fields for the pressed cell,
 * the double-click reference and the hovered cell are shared by OnMouseDown, OnMouseMove and
 * OnMouseUp. Most handlers do nothing beyond the base call while GridControl.IsUpdated is true.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Collections;
using System.Windows.Forms;

namespace ComCtrlsNet.GridControlInternals
{
  /// <summary>
  /// Panel that draws part of a GridControl and forwards its input to it. It does not hold cell
  /// data itself: rows, columns, zoom, selections and events all come from the GridControl passed
  /// to the constructor.
  /// </summary>
  public class GridPanel : UserControl
  {
    /// <summary>
    /// Required designer variable.
    /// </summary>
    protected System.ComponentModel.Container components = null;

    /// <summary>
    /// Owning grid, set once in the constructor and read by every drawing and input method here.
    /// </summary>
    protected GridControl _gridControl;

    /// <summary>
    /// Shared tooltip. ShowAlways lets it appear even when the containing form is not the active
    /// window.
    /// </summary>
    protected ToolTip _toolTip;

    
    // gridControl - GridControl, въ которомъ создана данная панель
    // userPaint - true, если данная панель перерисовывает себя сама, а false, если обработка OnPaint не предусмотрена и рисование в OnPaint базового класса UserControl
    public GridPanel(GridControl gridControl, bool userPaint)
    {
      InitializeComponent();

      _gridControl = gridControl;
      
      _toolTip = new ToolTip();
      _toolTip.ShowAlways = true;

      // The constructor reaches through the GridControl property here, so a null gridControl
      // throws at this point. These handlers clear the hovered cell when its row or column is
      // removed.
      this.GridControl.Cells.Rows.AfterRemove += new CollectionChangeHandler(Rows_AfterRemove);
      this.GridControl.Cells.Columns.AfterRemove += new CollectionChangeHandler(Columns_AfterRemove);
      
      // With these styles all painting happens in OnPaint into an off-screen buffer, background
      // erasing is skipped, and a BackColor with alpha is accepted.
      if (userPaint)
      {
        SetStyle(ControlStyles.UserPaint, true);
        SetStyle(ControlStyles.AllPaintingInWmPaint, true);
        SetStyle(ControlStyles.DoubleBuffer, true);
	      SetStyle(ControlStyles.SupportsTransparentBackColor, true);
      }
    }


    /// <summary>
    /// Clean up any resources being used.
    /// </summary>
    protected override void Dispose( bool disposing )
    {
      if( disposing )
      {
        if (components != null) 
        {
          components.Dispose();
        }
      }

      base.Dispose( disposing );
    }
		

    #region Component Designer generated code
    /// <summary>
    /// Required method for Designer support - do not modify 
    /// the contents of this method with the code editor.
    /// </summary>
    private void InitializeComponent()
    {
    }
    #endregion

    /// <summary>
    /// Editors currently open on this panel; their values are ICellEditor and they are enumerated
    /// as DictionaryEntry items in UpdateEditorsPositions.
    /// </summary>
    protected CellEditorsRepository _editors = null;
    
    /// <summary>
    /// Created on first access and then reused, so the field may stay null until something reads
    /// this property.
    /// </summary>
    public CellEditorsRepository CellEditors
    {
      get
      {
        if (_editors == null)
          _editors = new CellEditorsRepository(this);
        return _editors;
      }
    }


    /// <summary>
    /// Client rectangle in document coordinates, clipped to the document area. For example, if the
    /// client area maps to x -10..490, y 0..300 and the document is 400 by 200, the result is (0,
    /// 0, 400, 200). With no overlap, Intersect leaves an empty rectangle.
    /// </summary>
    public Rectangle VisibleDocRect
    {
      get
      {
        Rectangle result = Transformations.TransformRect(Transformations.GetControlToDocumentMatrix(GetScrollPosition(), _gridControl.Zoom), this.ClientRectangle);
        result.Intersect(new Rectangle(new Point(0, 0), this.GridControl.DocumentAreaSize));
        return result;
      }
    }
    
    /// <summary>
    /// Paints in a fixed order: editor positions, base paint, GridControl.OnPanelPaint, the cells,
    /// then selections over the cells and the current-cell frame over everything. Later layers are
    /// drawn on top of earlier ones.
    /// </summary>
    protected override void OnPaint(PaintEventArgs e)
    {
      UpdateEditorsPositions();
      
      base.OnPaint(e);

      // While the grid is being updated only the base paint runs.
      if (!_gridControl.IsUpdated)
      {

        GraphicsContainer stateOuter;
        
        // The outer container is saved so the catch block can restore the original transform and
        // clip before drawing the error text.
        stateOuter = e.Graphics.BeginContainer();
        try
        {
          _gridControl.OnPanelPaint(this, e);
          
          
          //EXPERIMENTAL---
          {
            // g is the same Graphics object as e.Graphics, so transforms set on g also apply to
            // the Graphics handed to each cell's Draw.
            Graphics g;
            
            g = e.Graphics;
            
            //Текущие трансформации действуют на координаты документа.
            g.MultiplyTransform(Transformations.GetDocumentToControlMatrix(this.GetScrollPosition(), _gridControl.Zoom), MatrixOrder.Prepend);
            
            // Three points are converted together: the client area's top-left and bottom-right
            // corners, and the cursor in client coordinates. The cursor point is later passed to
            // each cell relative to that cell's top-left corner.
            Point[] points = new Point[] { this.ClientRectangle.Location, new Point(this.ClientRectangle.Right, this.ClientRectangle.Bottom), this.PointToClient(Cursor.Position) };
            Transformations.GetControlToDocumentMatrix(this.GetScrollPosition(), _gridControl.Zoom).TransformPoints(points);

            // Unlike VisibleDocRect, this rectangle is not clipped to the document area before the
            // cell lookup.
            Rectangle visibleDocRect = Rectangle.FromLTRB(points[0].X, points[0].Y, points[1].X, points[1].Y);

            Range cellsInVisibleDocRect = _gridControl.Cells.GetCellsInRect(visibleDocRect, false);
            // When no cells fall in the rectangle, selections and the current-cell frame are
            // skipped as well, because they are drawn inside this block.
            if (cellsInVisibleDocRect.IsValid())
            {

              for (int r = cellsInVisibleDocRect.Top; r <= cellsInVisibleDocRect.Bottom; r++)
              {

                // Hidden rows and hidden columns get no drawing call at all.
                if (!this.GridControl.Cells.Rows[r].Hidden)
                {
                  for (int c = cellsInVisibleDocRect.Left; c <= cellsInVisibleDocRect.Right; c++)
                  {
                    if (!this.GridControl.Cells.Columns[c].Hidden)
                    {

                      GraphicsContainer stateInner;

                      // A per-cell container makes the translation and clip below apply to one
                      // cell only; EndContainer restores the state for the next cell.
                      stateInner = g.BeginContainer();

                      //Переносим систему координат на левый верхний угол очередной ячейки
                      g.TranslateTransform(_gridControl.Cells.Columns[c].Left, _gridControl.Cells.Rows[r].Top, MatrixOrder.Prepend);
                      
                      //Устанавливаем регион ограничения для рисования в пределах отрисовываемой ячейки
                      g.SetClip(new RectangleF(0, 0, _gridControl.Cells.Columns[c].Width + 1, _gridControl.Cells.Rows[r].Height + 1));
                      
                      //Определяем регион ячейки
                      RectangleF rect = new RectangleF(0, 0, _gridControl.Cells.Columns[c].Width, _gridControl.Cells.Rows[r].Height);

                      //Отрисовываем ячейку
                      _gridControl.Cells[r, c].CellDraw.Draw(this, new DrawArgs(e.Graphics, rect, null, new PointF(points[2].X - _gridControl.Cells.Columns[c].Left, points[2].Y - _gridControl.Cells.Rows[r].Top)));

                      // Must pair with BeginContainer above; without it translations would pile up
                      // from cell to cell.
                      g.EndContainer(stateInner);
                    }
                  }
                }
              }
              
              // Selection overlays are drawn only when highlighting is enabled and at least one
              // range is selected.
              if (this.GridControl.HighlightSelections && this.GridControl.Selections.Count >= 1)
              {
                // With focus, each range gets a translucent dark blue fill (alpha 80). Without
                // focus, it gets a grey fill (alpha 100) and no outline, so the user can see the
                // grid is inactive.
                if (this.GridControl.ContainsFocus)
                {
                  foreach (Range selection in this.GridControl.Selections)
                  {
                    GraphicsContainer state;
                    
                    state = g.BeginContainer();
                    using (Brush brush = new SolidBrush(Color.FromArgb(80, Color.DarkBlue)))
                    {
                      using (Pen pen = new Pen(brush, 4))
                      {
                        // Rectangle.Ceiling rounds every component up: (10.2, 5.0, 30.1, 12.0)
                        // becomes (11, 5, 31, 12).
                        g.FillRectangle(brush, System.Drawing.Rectangle.Ceiling(this.GridControl.Cells.RangeRectangle(selection)));
                      }
                    }
                    // A 4-pixel outline (alpha 150) is added only when exactly one range is
                    // selected; with two or more ranges only the fills are drawn.
                    if (this.GridControl.Selections.Count == 1)
                    {
                      using (Brush brush = new SolidBrush(Color.FromArgb(150, Color.DarkBlue)))
                      {
                        using (Pen pen = new Pen(brush, 4))
                        {
                          g.DrawRectangle(pen, System.Drawing.Rectangle.Ceiling(this.GridControl.Cells.RangeRectangle(selection)));
                        }
                      }
                    }
                    g.EndContainer(state);
                  }
                }
                else
                {
                  foreach (Range selection in this.GridControl.Selections)
                  {
                    GraphicsContainer state;
                    
                    state = g.BeginContainer();
                    using (Brush brush = new SolidBrush(Color.FromArgb(100, Color.DarkGray)))
                    {
                      using (Pen pen = new Pen(brush, 4))
                      {
                        g.FillRectangle(brush, System.Drawing.Rectangle.Ceiling(this.GridControl.Cells.RangeRectangle(selection)));
                      }
                    }
                    g.EndContainer(state);
                  }
                }
              }
              
              // The current-cell frame is drawn only if its position lies inside FullRange. It is
              // solid black 2 px with focus and translucent silver 2 px without.
              if (this.GridControl.HighlightCurrentCell)
              {
                if (_gridControl.Cells.FullRange.Contains(_gridControl.CurrentCellPos.GetPosition()))
                {
                  GraphicsContainer state = g.BeginContainer();
                  if (this.GridControl.ContainsFocus)
                  {
                    using (Pen pen = new Pen(Color.FromArgb(255, Color.Black), 2f))
                    {
                      g.DrawRectangle(pen, System.Drawing.Rectangle.Ceiling(this.GridControl.Cells.CellRectangle(this.GridControl.CurrentCellPos.GetPosition())));
                    }
                  }
                  else
                  {
                    using (Pen pen = new Pen(Color.FromArgb(180, Color.Silver), 2f))
                    {
                      g.DrawRectangle(pen, System.Drawing.Rectangle.Ceiling(this.GridControl.Cells.CellRectangle(this.GridControl.CurrentCellPos.GetPosition())));
                    }
                  }
                  g.EndContainer(state);
                }
              }
              
            }
          }
          //---END EXPERIMENTAL
        }
        catch (Exception ex)
        {
          // On any exception from painting, the graphics state is restored, the client area is
          // cleared to white and the exception text is drawn in 8 pt serif. The error is shown in
          // the panel and not rethrown.
          e.Graphics.EndContainer(stateOuter);
          e.Graphics.FillRectangle(Brushes.White, this.ClientRectangle);
          e.Graphics.DrawString(ex.ToString(), new Font(FontFamily.GenericSerif, 8), Brushes.Black, this.ClientRectangle);
        }
      }
    }

    /// <summary>
    /// Every coordinate transform in this class takes its scroll offset from here. The base version
    /// returns the grid's ScrollPosition, and derived panels may override it.
    /// </summary>
    public virtual Point GetScrollPosition()
    {
      return _gridControl.ScrollPosition;
    }

    public GridControl GridControl
    {
      get { return _gridControl; }
    }

    /// <summary>
    /// Forwards to the GridControl. The panel only tracks open editors through CellEditors.
    /// </summary>
    public void StartEdit(ICell cell, ICellEditor cellEditor)
    {
      this.GridControl.StartEdit(cell, cellEditor);
    }

    // Если forceClosing == true, то редактор, который не удалось закрыть, закрывается с отменой (Keys.Escape); метод вернет false, только если не удалось и это
    // Если forceClosing == false и закрыть редактор не удалось, то данный метод вернет false
    public bool StopAllEditors(bool forceClosing, bool cancelEdit)
    {
      // The method returns at the first editor that cannot be closed, and editors after it stay
      // open. For example, with three editors where the second refuses and forceClosing is false,
      // the result is false and the third is never asked.
      bool result = true;
      
      // The loop walks a snapshot of the editors, so it does not enumerate the live collection
      // while StopEdit runs.
      ICellEditor[] buf = new ICellEditor[CellEditors.Values.Count];
      CellEditors.Values.CopyTo(buf, 0);
      
      foreach (ICellEditor editor in buf)
      {
        // The first attempt sends Escape when cancelEdit is true and Keys.None otherwise. With
        // forceClosing set, a refusal is retried with Escape.
        if (!this.GridControl.StopEdit(editor, new System.Windows.Forms.KeyEventArgs(cancelEdit ? Keys.Escape : Keys.None)))
        {
          if (forceClosing)
          {
            if (this.GridControl.StopEdit(editor, new System.Windows.Forms.KeyEventArgs(Keys.Escape)))
              continue;
            else
            {
              result = false;
              break;
            }
          }
          else
          {
            result = false;
            break;
          }
        }
      }
      return result;
    }

    /// <summary>
    /// Returning true makes these keys reach OnKeyDown instead of being used for dialog navigation.
    /// The keys are plain Escape, Return, Tab and the arrows, plus Tab and the arrows with Shift.
    /// Other combinations, such as Ctrl with an arrow, go to the base class.
    /// </summary>
    protected override bool IsInputKey(Keys keyData)
    {
      switch (keyData)
      {
        case Keys.Escape:
        case Keys.Return:
        case Keys.Tab:
        case Keys.Left:
        case Keys.Up:
        case Keys.Right:
        case Keys.Down:
        case Keys.Tab | Keys.Shift:
        case Keys.Left | Keys.Shift:
        case Keys.Up | Keys.Shift:
        case Keys.Right | Keys.Shift:
        case Keys.Down | Keys.Shift:
          return true;
      }
      
      return base.IsInputKey(keyData);
    }
    

    /// <summary>
    /// Runs the normal hover logic for a screen point without a real mouse event: enter/leave, cell
    /// move and, through them, tooltips and cursors.
    /// </summary>
    public void DoMouseMove(Point cursorScreen)
    {
      // Получаем координаты курсора в локальной системе отображающей панели
      Point cursorClient = this.PointToClient(cursorScreen);
      
      // No buttons, zero clicks and zero wheel delta, so this is never treated as a press.
      this.OnMouseMove(new MouseEventArgs(MouseButtons.None, 0, cursorClient.X, cursorClient.Y, 0));
    }
    
    
    /// <summary>
    /// Hit-tests the press, raises OnCellMouseDown, records the pressed cell and updates the
    /// double-click state. A press outside all cells clears that state.
    /// </summary>
    protected override void OnMouseDown(MouseEventArgs e)
    {
      base.OnMouseDown(e);
      
      if (!_gridControl.IsUpdated)
      {
        Point[] points = new Point[] { new Point(e.X, e.Y) };
        
        Transformations.GetControlToDocumentMatrix(this.GetScrollPosition(), _gridControl.Zoom).TransformPoints(points);
        
        Position cellPos = _gridControl.Cells.PositionByPoint(points[0]);
        
        ICell cell = null;
        
        // PositionByPoint can return a position outside the grid, so the cell is looked up only
        // after the FullRange check.
        if (this.GridControl.Cells.FullRange.Contains(cellPos))
          cell = _gridControl.Cells[cellPos];
        
        if (cell != null)
        {
          // Event coordinates are made relative to the pressed cell's top-left corner in document
          // space.
          MouseEventArgsCell gridEventsArgs = MouseEventArgsCell.FromControlCoordinates(e, Transformations.GetDocumentToControlMatrix(this.GetScrollPosition(), _gridControl.Zoom), _gridControl.Cells.Columns[cellPos.Column].Left, _gridControl.Cells.Rows[cellPos.Row].Top);

          this.GridControl.OnCellMouseDown(this, cell, gridEventsArgs);
          
          this.GridControl.Invalidate(true);
          
          // A second press counts as a double click only if it uses the left button, lands on the
          // same cell as the reference press, comes within DoubleClickTime, and the reference
          // point lies in a DoubleClickSize box centred on the new point. Any other press becomes
          // the new reference.
          if ( e.Button == MouseButtons.Left && cellPos == _mouseDblClickCellPos )
          {
            DateTime dtNow = DateTime.Now;
            // DoubleClickTime is in milliseconds and a tick is 100 ns, hence the factor 10000. For
            // example, 500 ms gives 5,000,000 ticks.
            if ( dtNow.Ticks < _lastMouseDownTime + SystemInformation.DoubleClickTime * 10000 )
            {
              // The box is centred on the current point. With a 4 by 4 size at (50, 50) it spans x
              // 48..51 and y 48..51, because Rectangle.Contains excludes the right and bottom
              // edges.
              Point p = new Point(e.X - SystemInformation.DoubleClickSize.Width/2, e.Y - SystemInformation.DoubleClickSize.Height/2);
              Rectangle r = new Rectangle(p, SystemInformation.DoubleClickSize);
              if ( r.Contains(_lastMouseDownPoint) )
              {
                // Наконец-то определили double click
                _doubleClickIndicated = true;
                // The reference is cleared after a detected double click, so a third quick press
                // starts a new pair and cannot pair with the second.
                _mouseDblClickCellPos = Position.Empty;
                _lastMouseDownTime = 0;
                _lastMouseDownPoint = Point.Empty;
              }
              else
              {
                _doubleClickIndicated = false;
                _mouseDblClickCellPos = cellPos;
                _lastMouseDownTime = DateTime.Now.Ticks;
                _lastMouseDownPoint = new Point(e.X, e.Y);
              }
            }
            else
            {
              _doubleClickIndicated = false;
              _mouseDblClickCellPos = cellPos;
              _lastMouseDownTime = DateTime.Now.Ticks;
              _lastMouseDownPoint = new Point(e.X, e.Y);
            }
          }
          else
          {
            // Не левая кнопка или для одной кнопки ячейка была не определена, либо координаты не совпадают
            _doubleClickIndicated = false;
            _mouseDblClickCellPos = cellPos;
            _lastMouseDownTime = DateTime.Now.Ticks;
            _lastMouseDownPoint = new Point(e.X, e.Y);
          }

          // From here until MouseUp, move and up events go to this cell even if the cursor leaves
          // it.
          _mouseFocusedCellPos = cellPos;
          
        }
        else
        {
          // A press outside all cells clears the pressed cell and the double-click reference.
          Trace.WriteLine("Cell under mouse cursor not found");
          _mouseFocusedCellPos = Position.Empty;
          _mouseDblClickCellPos = Position.Empty;
          _lastMouseDownTime = 0;
          _lastMouseDownPoint = Point.Empty;
        }
      }
    }
    
    /// <summary>
    /// Cell of the reference press for double-click detection. It is Empty after a detected double
    /// click or a press outside the cells.
    /// </summary>
    protected Position _mouseDblClickCellPos = Position.Empty;
    /// <summary>
    /// DateTime ticks of the reference press; 0 means there is none.
    /// </summary>
    protected long _lastMouseDownTime = 0;
    /// <summary>
    /// Client coordinates of the reference press. OnMouseUp also passes it as the press point for
    /// the context menu, which gives (0, 0) after it has been cleared.
    /// </summary>
    protected Point _lastMouseDownPoint = Point.Empty;
    
    /// <summary>
    /// Set by OnMouseDown on the second press of a double click and read by OnMouseUp to raise
    /// DoubleClick instead of Click.
    /// </summary>
    protected bool _doubleClickIndicated = false;


    
    /// <summary>
    /// Cell that received the last press, held until OnMouseUp. While set and valid, moves and
    /// releases are reported to this cell.
    /// </summary>
    internal Position _mouseFocusedCellPos = Position.Empty;
    
    /// <summary>
    /// Cell currently under the cursor, used to raise enter/leave events only when the hovered cell
    /// changes.
    /// </summary>
    protected Position _lastCellUnderMousePos = Position.Empty;


    /// <summary>
    /// Resolves the cell under the release point, then reports to the pressed cell if there is one,
    /// otherwise to the cell under the cursor.
    /// </summary>
    protected override void OnMouseUp(MouseEventArgs e)
    {
      base.OnMouseUp(e);
      
      if (!_gridControl.IsUpdated)
      {
        Point[] points = new Point[] { new Point(e.X, e.Y) };

        Transformations.GetControlToDocumentMatrix(this.GetScrollPosition(), _gridControl.Zoom).TransformPoints(points);
        
        Position cellPos = _gridControl.Cells.PositionByPoint(points[0]);

        ICell cell = null;
        
        if (this.GridControl.Cells.FullRange.Contains(cellPos))
          cell = _gridControl.Cells[cellPos];
        
        // Click or DoubleClick is raised only when the release is over the same cell as the press;
        // MouseUp for the pressed cell is raised either way.
        if (_mouseFocusedCellPos != Position.Empty && _gridControl.Cells.IsValidPosition(_mouseFocusedCellPos))
        {
          MouseEventArgsCell gridEventsArgs = MouseEventArgsCell.FromControlCoordinates(e, Transformations.GetDocumentToControlMatrix(this.GetScrollPosition(), _gridControl.Zoom), _gridControl.Cells.Columns[_mouseFocusedCellPos.Column].Left, _gridControl.Cells.Rows[_mouseFocusedCellPos.Row].Top);
          
          if ( _doubleClickIndicated )
          {
            // Генерируем событие DoubleClick, если обе точки находятся на одной ячейке
            if (cellPos == _mouseFocusedCellPos)
            {
              this.GridControl.OnCellMouseDoubleClick(this, _gridControl.Cells[_mouseFocusedCellPos], gridEventsArgs);
              // The flag is cleared once DoubleClick has been raised, so the next release produces
              // an ordinary Click.
              _doubleClickIndicated = false;
            }
          }
          else
          {
            // Генерируем событие Click, если обе точки находятся на одной ячейке
            if (cellPos == _mouseFocusedCellPos)
            {
              this.GridControl.OnCellMouseClick(this, _gridControl.Cells[_mouseFocusedCellPos], gridEventsArgs);
            }
          }

          this.GridControl.OnCellMouseUp(this, _gridControl.Cells[_mouseFocusedCellPos], gridEventsArgs);

        }
        else if (cell != null)
        {
          // No valid pressed cell, for example when the press began outside the cells, so only
          // MouseUp is reported to the cell under the cursor.
          MouseEventArgsCell gridEventsArgs = MouseEventArgsCell.FromControlCoordinates(e, Transformations.GetDocumentToControlMatrix(this.GetScrollPosition(), _gridControl.Zoom), _gridControl.Cells.Columns[cellPos.Column].Left, _gridControl.Cells.Rows[cellPos.Row].Top);
          this.GridControl.OnCellMouseUp(this, cell, gridEventsArgs);
        }
        else
          Trace.WriteLine(DateTime.Now.ToString() + " - MouseUp - Cell under mouse cursor not found");
        
        // A right-button release asks for a context menu with the stored press point and the
        // release point.
        switch (e.Button)
        {
          case MouseButtons.Left:
            break;
          case MouseButtons.Right:
            OnContextMenuPopup(this, _lastMouseDownPoint, new Point(e.X, e.Y));
            break;
        }

        // Ends the press; later moves fall back to hover tracking.
        _mouseFocusedCellPos = Position.Empty;
      }
    }
    
    protected override void OnMouseMove(MouseEventArgs e)
    {
      // Any exception here is shown in a message box rather than passed to the message loop.
      try
      {
        base.OnMouseMove(e);

        if (!_gridControl.IsUpdated)
        {
          Point[] points = new Point[] { new Point(e.X, e.Y) };
          
          Transformations.GetControlToDocumentMatrix(this.GetScrollPosition(), _gridControl.Zoom ).TransformPoints(points);
          
          Position cellPos = _gridControl.Cells.PositionByPoint(points[0]);
          
          ICell cell = null;
          
          if (this.GridControl.Cells.FullRange.Contains(cellPos))
            cell = _gridControl.Cells[cellPos];
          
          // While a cell is pressed, moves go only to that cell, and no enter or leave events are
          // raised during the drag.
          if (_mouseFocusedCellPos != Position.Empty && _gridControl.Cells.IsValidPosition(_mouseFocusedCellPos))
          {
            MouseEventArgsCell gridEventsArgs = MouseEventArgsCell.FromControlCoordinates(e, Transformations.GetDocumentToControlMatrix(this.GetScrollPosition(), _gridControl.Zoom), _gridControl.Cells.Columns[_mouseFocusedCellPos.Column].Left, _gridControl.Cells.Rows[_mouseFocusedCellPos.Row].Top);
            this.GridControl.OnCellMouseMove(this, _gridControl.Cells[_mouseFocusedCellPos], gridEventsArgs);
          }
          else
          {
            // Генерирование события
            if ( _lastCellUnderMousePos != Position.Empty && _lastCellUnderMousePos != cellPos && _gridControl.Cells.IsValidPosition(_lastCellUnderMousePos) )
            {
              MouseEventArgsCell.FromControlCoordinates(e, Transformations.GetDocumentToControlMatrix(GetScrollPosition(), _gridControl.Zoom), _gridControl.Cells.Columns[_lastCellUnderMousePos.Column].Left, _gridControl.Cells.Rows[_lastCellUnderMousePos.Row].Top);

              // When hover moves from cell (2,3) to (2,4), this raises Leave for (2,3). Below,
              // Enter and then Move are raised for (2,4).
              this.GridControl.OnCellMouseLeave(this, _gridControl.Cells[_lastCellUnderMousePos], System.EventArgs.Empty);
            }

            if (cell != null)
            {
              MouseEventArgsCell gridEventsArgs = MouseEventArgsCell.FromControlCoordinates(e, Transformations.GetDocumentToControlMatrix(this.GetScrollPosition(), _gridControl.Zoom), _gridControl.Cells.Columns[cellPos.Column].Left, _gridControl.Cells.Rows[cellPos.Row].Top);
              
              // Enter fires only when the hovered position changes; Move is raised on every call.
              if (_lastCellUnderMousePos != cellPos)
              {
                _lastCellUnderMousePos = cellPos;
                this.GridControl.OnCellMouseEnter(this, cell, System.EventArgs.Empty);
              }
              else
                _lastCellUnderMousePos = cellPos;
              
              this.GridControl.OnCellMouseMove(this, cell, gridEventsArgs);
            }
            else
            {
              // Outside all cells the hover is forgotten, so re-entering any cell raises Enter
              // again.
              _lastCellUnderMousePos = Position.Empty;
            }
          }
          
        }
      }
      catch (Exception ex)
      {
        System.Windows.Forms.MessageBox.Show(this.ToString() + "OnMouseMove: " + ex.ToString(), "Exception report", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Hand);
      }
    }
    
    /// <summary>
    /// Null or empty text leaves the tooltip unchanged rather than clearing it.
    /// </summary>
    public virtual void SetToolTip(string text)
    {
      if (text != null && text != "")
      {
        _toolTip.Active = true;
        _toolTip.SetToolTip( this, text );
      }
    }

    /// <summary>
    /// Deactivates the tooltip without removing its text; the next SetToolTip call activates it
    /// again.
    /// </summary>
    public virtual void ResetToolTip()
    {
      _toolTip.Active = false;
    }
    
    /// <summary>
    /// These pass-through overrides add nothing to the base handling; cell-level clicks are
    /// produced in OnMouseUp instead.
    /// </summary>
    protected override void OnMouseWheel(MouseEventArgs e)
    {
      base.OnMouseWheel(e);
    }
    
    protected override void OnMouseEnter(EventArgs e)
    {
      base.OnMouseEnter(e);
    }
    
    /// <summary>
    /// When the cursor leaves the panel, the last hovered cell's behavior is told directly, the
    /// hover is cleared and the tooltip is hidden.
    /// </summary>
    protected override void OnMouseLeave(EventArgs e)
    {
      base.OnMouseLeave(e);
      
      if (!_gridControl.IsUpdated)
      {
        if (_lastCellUnderMousePos != Position.Empty && this.GridControl.Cells.IsValidPosition(_lastCellUnderMousePos))
        {
          // This calls the cell's CellBehavior directly rather than GridControl.OnCellMouseLeave,
          // which the move handler uses.
          _gridControl.Cells[_lastCellUnderMousePos].CellBehavior.OnMouseLeave(this, EventArgs.Empty);
        }
        _lastCellUnderMousePos = Position.Empty;
        ResetToolTip();
      }
    }
    
    protected override void OnClick(EventArgs e)
    {
      base.OnClick (e);
    }
    
    protected override void OnDoubleClick(EventArgs e)
    {
      base.OnDoubleClick (e);
    }

    /// <summary>
    /// Drag events carry screen coordinates, so the point is first converted to client and then to
    /// document coordinates.
    /// </summary>
    protected override void OnDragDrop(DragEventArgs drgevent)
    {
      base.OnDragDrop (drgevent);

      if (!_gridControl.IsUpdated)
      {
        Point mousePosition = this.PointToClient(new Point(drgevent.X, drgevent.Y));
        
        Point[] points = new Point[] { mousePosition };
        
        Transformations.GetControlToDocumentMatrix(this.GetScrollPosition(), _gridControl.Zoom).TransformPoints(points);
        
        Position cellPos = _gridControl.Cells.PositionByPoint(points[0]);
        
        ICell cell = null;
        
        if (this.GridControl.Cells.FullRange.Contains(cellPos))
          cell = _gridControl.Cells[cellPos];

        DragEventArgsCell gridEventsArgs;
        
        // Over a cell the arguments include cell-relative coordinates. Outside the cells they
        // carry only the drag data and effects, and the cell passed on is null.
        if (cell != null)
        {
          gridEventsArgs = DragEventArgsCell.FromControlCoordinates(drgevent.Data, drgevent.KeyState, drgevent.AllowedEffect, drgevent.Effect,
            mousePosition.X, mousePosition.Y, Transformations.GetDocumentToControlMatrix(this.GetScrollPosition(), _gridControl.Zoom),
            _gridControl.Cells.Columns[cellPos.Column].Left, _gridControl.Cells.Rows[cellPos.Row].Top);
        }
        else
        {
          gridEventsArgs = new DragEventArgsCell(drgevent.Data, drgevent.KeyState, drgevent.AllowedEffect, drgevent.Effect);
        }
        _gridControl.OnCellMouseDragDrop(this, cell, gridEventsArgs);
      }
    }
    
    protected override void OnDragEnter(DragEventArgs drgevent)
    {
      base.OnDragEnter (drgevent);
    }
    
    /// <summary>
    /// Setting the drag cell to null raises DragLeave for the last cell the drag was over.
    /// </summary>
    protected override void OnDragLeave(EventArgs e)
    {
      DragOverCell = null;
      
      base.OnDragLeave (e);
    }

    
    /// <summary>
    /// Last cell that received DragEnter. It is compared by reference in the DragOverCell setter.
    /// </summary>
    private ICell _prevDragOverCell = null;
    
    protected ICell DragOverCell
    {
      get 
      {
        return _prevDragOverCell;
      }
      set 
      {
        // Assigning the same cell again raises nothing, so repeated DragOver events on one cell
        // produce one DragEnter. A change raises DragLeave for the old cell first, then DragEnter
        // for the new one.
        if ( object.ReferenceEquals(value, _prevDragOverCell) == false)
        {
          if (_prevDragOverCell != null)
          {
            _gridControl.OnCellMouseDragLeave(this, _prevDragOverCell, System.EventArgs.Empty);
          }
          if (value != null)
          {
            _gridControl.OnCellMouseDragEnter(this, value, System.EventArgs.Empty);
          }
          _prevDragOverCell = value;
        }
      }
    }
    
    /// <summary>
    /// Each drag-over updates the drag cell, which raises enter/leave on a change, then raises
    /// DragOver for the cell under the pointer or for null.
    /// </summary>
    protected override void OnDragOver(DragEventArgs drgevent)
    {
      base.OnDragOver (drgevent);

      if (!_gridControl.IsUpdated)
      {
        Point mousePosition = this.PointToClient(new Point(drgevent.X, drgevent.Y));
        
        Point[] points = new Point[] { mousePosition };

        Transformations.GetControlToDocumentMatrix(this.GetScrollPosition(), _gridControl.Zoom).TransformPoints(points);
        
        Position cellPos = _gridControl.Cells.PositionByPoint(points[0]);
        
        ICell cell = null;
        
        if (this.GridControl.Cells.FullRange.Contains(cellPos))
        {
          cell = _gridControl.Cells[cellPos]; 
        }
        DragOverCell = cell;

        DragEventArgsCell gridEventsArgs;
        
        if (cell != null)
        {
          // Генерируем события
          gridEventsArgs = DragEventArgsCell.FromControlCoordinates(drgevent.Data, drgevent.KeyState, drgevent.AllowedEffect, drgevent.Effect,
            mousePosition.X, mousePosition.Y, Transformations.GetDocumentToControlMatrix(this.GetScrollPosition(), _gridControl.Zoom),
            _gridControl.Cells.Columns[cellPos.Column].Left, _gridControl.Cells.Rows[cellPos.Row].Top);
          _prevDragOverCell = cell;
        }
        else
        {
          gridEventsArgs = new DragEventArgsCell(drgevent.Data, drgevent.KeyState, drgevent.AllowedEffect, drgevent.Effect);
          _prevDragOverCell = null;
        }

        _gridControl.OnCellMouseDragOver(this, cell, gridEventsArgs);
        // The effect chosen by the grid's handlers is copied back, so the drag source sees it. If
        // a handler sets Copy, the drop cursor shows Copy.
        drgevent.Effect = gridEventsArgs.Effects;
      }
    }

    
    /// <summary>
    /// Key events go to the current cell, or with a null cell when there is no current position.
    /// The whole grid is repainted only if a handler marked the event handled.
    /// </summary>
    protected override void OnKeyDown(KeyEventArgs e)
    {
      base.OnKeyDown(e);

      if (!_gridControl.IsUpdated)
      {
        if (this.GridControl.CurrentCellPos.GetPosition() != Position.Empty)
          this.GridControl.OnCellKeyDown(this, this.GridControl.Cells[this.GridControl.CurrentCellPos.GetPosition()], e);
        else
          this.GridControl.OnCellKeyDown(this, null, e);

        if (e.Handled)
          this.GridControl.Invalidate(true);
      }
    }

    protected override void OnKeyUp(KeyEventArgs e)
    {
      base.OnKeyUp(e);

      if (!_gridControl.IsUpdated)
      {
        if (this.GridControl.CurrentCellPos.GetPosition() != Position.Empty)
          this.GridControl.OnCellKeyUp(this, this.GridControl.Cells[this.GridControl.CurrentCellPos.GetPosition()], e);
        else
          this.GridControl.OnCellKeyUp(this, null, e);

        if (e.Handled)
          this.GridControl.Invalidate(true);
      }
    }

    protected override void OnKeyPress(KeyPressEventArgs e)
    {
      base.OnKeyPress(e);

      if (!_gridControl.IsUpdated)
      {
        if (this.GridControl.CurrentCellPos.GetPosition() != Position.Empty)
          this.GridControl.OnCellKeyPress(this, this.GridControl.Cells[this.GridControl.CurrentCellPos.GetPosition()], e);
        else
          this.GridControl.OnCellKeyPress(this, null, e);

        if (e.Handled)
          this.GridControl.Invalidate(true);
      }
    }
    
    /// <summary>
    /// Repaints on focus loss so selections and the current-cell frame switch to their unfocused
    /// colours in OnPaint.
    /// </summary>
    protected override void OnLeave(EventArgs e)
    {
      base.OnLeave(e);
      
      this.Invalidate();
    }
    
    // Если были осуществлены промотки, то позиции редакторов становяться неактуальными, при этом
    // OnScroll не срабатывает, так как он сработал на просмотры в другом AutoScrollablePanel, которому и был направлен фокус
    // В результате имеем, что на MouseDown срабатывает OnMouseDown в GridControl, где происходят промотки, затем идет послед-
    // нее приращение на мышиный Wheel, которое и назначает фокус на редактор (_isEditMode:= True). После чего этот редактор
    // оказывается не на своем месте, так как его координаты не обновились.
    // Этот метод вызывается перед стартом работы ф-и OnPaint (здесь координаты редакторов всегда актуальны)
    public void UpdateEditorsPositions()
    {
      // For each open editor, the cell's document corners are rounded up, converted to control
      // coordinates, and used as the editor's location and size. For example, corners mapping to
      // (70, 20) and (120, 38) give a 50 by 18 editor.
      foreach (DictionaryEntry de in this.CellEditors)
      {
        ICellEditor editor = (ICellEditor)de.Value;

        // The editor's cell position indexes Columns and Rows directly, so it must still refer to
        // an existing row and column.
        Position editorCell = editor.CellPosition;

        PointF beginCell = new PointF(this.GridControl.Cells.Columns[editorCell.Column].Left, this.GridControl.Cells.Rows[editorCell.Row].Top);
        PointF endCell = new PointF(beginCell.X + this.GridControl.Cells.Columns[editorCell.Column].Width, beginCell.Y + this.GridControl.Cells.Rows[editorCell.Row].Height);


        Point[] points = new Point[] { Point.Ceiling(beginCell), Point.Ceiling(endCell) };

        Transformations.GetDocumentToControlMatrix(this.GetScrollPosition(), this.GridControl.Zoom).TransformPoints(points);


        editor.LocationEditor = points[0];

        editor.SizeEditor = new Size(points[1].X - points[0].X, points[1].Y - points[0].Y);
      }
    }
    
    /// <summary>
    /// Picks the panel cursor. The grid's WaitCursor is always kept. Otherwise the pressed cell's
    /// cursor comes first, then the hovered cell's, and otherwise the grid's own cursor.
    /// </summary>
    public virtual void UpdateCursor()
    {
      Cursor result = this.GridControl.Cursor;

      if (result != Cursors.WaitCursor)
      {
        if (_gridControl.Cells.IsValidPosition(_mouseFocusedCellPos))
        {
          result = _gridControl.Cells[_mouseFocusedCellPos].Cursor;
        }
        else
        {
          if (_gridControl.Cells.IsValidPosition(_lastCellUnderMousePos))
          {
            result = _gridControl.Cells[_lastCellUnderMousePos].Cursor;
          }
        }
      }

      this.Cursor = result;
    }
    
    /// <summary>
    /// Repaints to show the focused colours and lets the GridControl decide where focus should go.
    /// </summary>
    protected override void OnGotFocus(EventArgs e)
    {
      base.OnGotFocus(e);

      this.Invalidate();

      this.GridControl.DistributeFocus();
    }

    /// <summary>
    /// Both overloads only forward to the GridControl; this one identifies the place by point and
    /// the other by cell position.
    /// </summary>
    protected virtual void OnContextMenuPopup(GridPanel senderPanel, Point mousePos, Point menuPos)
    {
      _gridControl.OnContextMenuPopup(senderPanel, mousePos, menuPos);
    }
    
    protected virtual void OnContextMenuPopup(GridPanel senderPanel, Position mouseCellPos, Point menuPos)
    {
      _gridControl.OnContextMenuPopup(senderPanel, mouseCellPos, menuPos);
    }

    /// <summary>
    /// Only an exact match of the removed index with the hovered row clears the hover; the same
    /// holds for columns below.
    /// </summary>
    private void Rows_AfterRemove(object sender, CollectionChangeEventArgs e)
    {
      if ( e.Index == _lastCellUnderMousePos.Row )
        _lastCellUnderMousePos = Position.Empty;
    }

    private void Columns_AfterRemove(object sender, CollectionChangeEventArgs e)
    {
      if ( e.Index == _lastCellUnderMousePos.Column )
      _lastCellUnderMousePos = Position.Empty;
    }
  }
}
