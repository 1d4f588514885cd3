/*
 * Hosts a spreadsheet-like grid as four panels arranged around a fixed header area (top-left, top,
 * left and the scrolling table), plus a small hidden panel that holds keyboard focus when no cell
 * editor is open. The cell collection reports changes to the document size and the fixed-area
 * size, and these drive the scroll ranges and the panel layout. Mouse, key, drag and context-menu
 * input from the panels is routed back here and forwarded to the behavior object of the target
 * cell. Cell editors are placed over a cell by mapping its document rectangle through the owning
 * panel's scroll position and zoom, and each panel keeps its own editors until a cell behavior
 * agrees to finish editing. BeginUpdate/EndUpdate nest through a counter that suppresses repaints,
 * and WndProc answers custom window messages that read or change cells, rows and columns, passing
 * a cell position packed into one integer.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Runtime.InteropServices;
using System.Collections;
using System.ComponentModel;
using ComCtrlsNet.GridControlInternals;

namespace ComCtrlsNet
{
    /// <summary>
    /// The grid itself draws nothing: OnPaint and OnPanelPaint add no drawing, so all cell painting
    /// happens in the panels, which call back into this control for cells, selections and the
    /// current position.
    /// </summary>
    public class GridControl : GridControlInternals.CustomScrollControl
    {
        private System.ComponentModel.Container components;
        /// <summary>
        /// Collection of grid cells.
        /// </summary>
        private CellsCollection _cells;
        /// <summary>
        /// Represents top panel area of document.
        /// </summary>
        private GridControlInternals.GridPanelTop _topPanel;
        /// <summary>
        /// Represents left panel area of document.
        /// </summary>
        private GridControlInternals.GridPanelLeft _leftPanel;
        /// <summary>
        /// Represents top-left panel area of document.
        /// </summary>
        private GridControlInternals.GridPanelTopLeft _topleftPanel;
        /// <summary>
        /// Represents main panel area of document.
        /// </summary>
        private GridControlInternals.GridPanelTable _tablePanel;
        /// <summary>
        /// Special panel for correct focus distribution.
        /// </summary>
        private GridControlInternals.GridPanelHidden _hiddenFocusPanel;
        /// <summary>
        /// Collection of selected cells.
        /// </summary>
        protected GridControlInternals.Selections _selections;
        private System.Windows.Forms.ImageList _imageList;
        /// <summary>
        /// Nesting counter of BeginUpdate/EndUpdate calls.
        /// </summary>
        protected int _updatingCounter;
        /// <summary>
        /// Current position.
        /// </summary>
        protected CurrentCellPosition _currentCellPos;

        #region Events and handlers

        /// <summary>
        /// Occures when context menu is about to show.
        /// </summary>
        public event ContextMenuPopupEventHandler ContextMenuPopup;
        
        /// <summary>
        /// Occurs when value of any cell of the grid has been modified.
        /// </summary>
        public event System.EventHandler ValueModified;

        /// <summary>
        /// Occures when ReadOnly property changes.
        /// </summary>
        public event System.EventHandler ReadOnlyChanged;

        /// <summary>
        /// Occurs before edit cell value will start.
        /// </summary>
        public event GridControlInternals.BeforeCellValueEditEventHandler BeforeCellValueEdit;

        /// <summary>
        /// Occurs after edit cell value finished.
        /// </summary>
        public event GridControlInternals.AfterCellValueEditEventHandler AfterCellValueEdit;

        #endregion

        #region Internal fields

        /// <summary>
        /// Determine whether to notify ValueModified event.
        /// </summary>
        private bool _notifyValueModified = true;
        /// <summary>
        /// True if needs to highlight current cell.
        /// </summary>
        protected bool _highlightCurrentCell = true;
        /// <summary>
        /// True if needs to highlight selections.
        /// </summary>
        protected bool _highlightSelections = true;

        #endregion

        #region Public properties

        /// <summary>
        /// Setting this only stores the flag; it does not invalidate, so the change shows on the
        /// next repaint.
        /// </summary>
        public bool HighlightCurrentCell
        {
            get
            {
                return _highlightCurrentCell;
            }
            set
            {
                _highlightCurrentCell = value;
            }
        }

        /// <summary>
        /// Like HighlightCurrentCell, this only stores the flag and triggers no repaint.
        /// </summary>
        public bool HighlightSelections
        {
            get
            {
                return _highlightSelections;
            }
            set
            {
                _highlightSelections = value;
            }
        }

        #endregion

        /// <summary>
        /// InitializeComponent is empty, so all child panels, the selection set, the current
        /// position and the cell collection are built in InitializeGrid.
        /// </summary>
        public GridControl()
        {
            InitializeComponent();
            InitializeGrid();
        }

        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams cp = base.CreateParams;
                cp.ExStyle |= 0x200; // WS_EX_CLIENTEDGE
                return cp;
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    _cells.DocumentSizeChanged -= Cells_DocumentSizeChanged;
                    _cells.FixedAreaSizeChanged -= Cells_FixedAreaSizeChanged;
                    _currentCellPos.AfterPositionChanged -= _currentCellPos_PositionChanged;
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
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

        #region Initialization
        /// <summary>
        /// Builds the child controls and then subscribes to the cell collection and the current
        /// position. Selections and the current position are created first, before any panel, and
        /// every panel receives this grid in its constructor.
        /// </summary>
        private void InitializeGrid()
        {
            #region Create controls
            // The current position starts at (-1, -1), outside every real cell, until a row and
            // column exist and something sets it.
            _selections = new GridControlInternals.Selections(this);
            _currentCellPos = new CurrentCellPosition(this, -1, -1);

            // The header panels start hidden; OnControlsLayoutChanged shows each one only when the
            // fixed area has a non-zero size in its direction.
            _topPanel = new GridPanelTop(this);
            _topPanel.Visible = false;

            _topleftPanel = new GridPanelTopLeft(this);
            _topleftPanel.Visible = false;

            _leftPanel = new GridPanelLeft(this);
            _leftPanel.Visible = false;

            _tablePanel = new GridPanelTable(this);
            _tablePanel.Visible = true;

            // The hidden panel sits at the origin with a fixed 20x20 size. After SendToBack it
            // lies under the header and table panels, so it can hold focus and receive keys
            // without being seen.
            _hiddenFocusPanel = new GridPanelHidden(this);
            _hiddenFocusPanel.Visible = true;
            _hiddenFocusPanel.Location = new Point(0, 0);
            _hiddenFocusPanel.Size = new Size(20, 20);

            // The order here sets the initial z-order; SendToBack on the next line then moves the
            // focus panel below all the others.
            Controls.AddRange(new Control[] { _topPanel, _topleftPanel, _leftPanel, _tablePanel, _hiddenFocusPanel });
            _hiddenFocusPanel.SendToBack();

            _topPanel.TabStop = false;
            _topleftPanel.TabStop = false;
            _leftPanel.TabStop = false;
            _tablePanel.TabStop = false;
            // Only the hidden panel is a tab stop, so tabbing into the grid always lands on it,
            // and it then receives keyboard input when no editor is open.
            _hiddenFocusPanel.TabStop = true;
            #endregion
            
            //Size of document
            DocumentAreaSize = Cells.DocumentSize;

            // From here on, any change in row or column sizes updates the scroll range, and any
            // change in the fixed row or column count re-lays out the panels.
            _cells.DocumentSizeChanged += Cells_DocumentSizeChanged;
            _cells.FixedAreaSizeChanged += Cells_FixedAreaSizeChanged;
            _currentCellPos.AfterPositionChanged += _currentCellPos_PositionChanged;
        }
        #endregion

        #region Methods

        #region Updating methods

        /// <summary>
        /// Starts or nests a batch of changes. Only the outermost call must stop all open editors;
        /// if an editor refuses, nothing changes and false is returned. Nested calls (counter
        /// already above 0) just increment. A caller that receives false has not raised the
        /// counter.
        /// </summary>
        public virtual bool BeginUpdate()
        {
            bool result = true;
            // The || short-circuits, so StopAllEditors runs only when the counter is 0. Example:
            // counter 0, all editors stop, counter becomes 1; a second call raises it to 2 without
            // touching editors.
            if (_updatingCounter > 0 || StopAllEditors())
            {
                // Marks the selection set as inside a batch; EndUpdate clears the flag only when
                // the counter falls back to 0.
                Selections.IsUpdated = true;
                _updatingCounter++;
            }
            else
                result = false;
            return result;
        }

        /// <summary>
        /// Decrements the nesting counter by one. The refresh argument has effect only on the
        /// outermost call.
        /// </summary>
        public virtual int EndUpdate(bool refresh)
        {
            return EndUpdate(refresh, false);
        }

        /// <summary>
        /// Ends one level of batching, or all levels when resetCounter is true, and returns the
        /// counter left afterwards.
        /// </summary>
        public virtual int EndUpdate(bool refresh, bool resetCounter)
        {
            // The counter is raised to at least 1, so an EndUpdate with no matching BeginUpdate
            // still acts as the outermost call, may refresh, and leaves the counter at 0.
            if (_updatingCounter < 1)
                _updatingCounter = 1;
            // The refresh request is honoured only when this call ends the last level or resets
            // the counter. Example: counter 2 with refresh true gives needRefresh false and the
            // counter becomes 1; counter 1 with refresh true refreshes the cells and the counter
            // becomes 0.
            bool needRefresh = (resetCounter || _updatingCounter <= 1) ? refresh : false;
            if (needRefresh)
                RefreshCells(true);
            // With resetCounter the whole nesting is dropped at once, whatever its depth.
            if (resetCounter)
                _updatingCounter = 0;
            else
            {
                if (_updatingCounter > 0)
                    _updatingCounter--;
            }
            // The selection batch flag is cleared only when no batch remains open.
            if (_updatingCounter <= 0)
                Selections.IsUpdated = false;
            return _updatingCounter;
        }
        
        #endregion

        #region Manipulate with grid

        /// <summary>
        /// Removes every row and column inside one batch, so the cells are recalculated and
        /// invalidated once through EndUpdate(true) and not after each removal.
        /// </summary>
        public void Clear()
        {
            // The result of BeginUpdate is not checked; if an editor refuses to stop, the clearing
            // still runs with the counter unchanged.
            this.BeginUpdate();

            // Selections and the current position are reset before any rows or columns are
            // removed.
            Selections.Clear();
            CurrentCellPos.SetPosition(Position.Empty);

            // The fixed counts are set to 0 first, then RemoveAt(0, Count) removes all remaining
            // rows and columns from index 0.
            this.Rows.FixedCount = 0;
            this.Columns.FixedCount = 0;
            if (this.Rows.Count > 0)
                this.Cells.Rows.RemoveAt(0, Cells.Rows.Count);
            if (this.Columns.Count > 0)
                this.Cells.Columns.RemoveAt(0, Cells.Columns.Count);

            this.EndUpdate(true);
        }
        #endregion

        #region Refreshing methods

        /// <summary>
        /// Recalculates column and row geometry, invalidates the cells and the current-position
        /// display, then repaints. Columns are recalculated before rows, and both before the
        /// invalidation that depends on them.
        /// </summary>
        public void RefreshCells(bool force)
        {
            Cells.Columns.Recalc(force);
            Cells.Rows.Recalc(force);
            Cells.InvalidateCells(force);
            CurrentCellPos.Refresh();
            Refresh(force);
        }

		/// <summary>
		/// True while at least one BeginUpdate is still open; Refresh uses it to skip painting.
		/// </summary>
		public bool IsUpdated
		{
			get
			{
				return (_updatingCounter > 0);
			}
		}

        /// <summary>
        /// Refresh() goes through Refresh(false), so a plain Refresh is also suppressed while the
        /// grid is updating.
        /// </summary>
        public override void Refresh()
        {
            Refresh(false);
        }

        public virtual void Refresh(bool force)
        {
            if(!IsUpdated) //Do not refresh in locked state
            {
                // The null check allows Refresh calls that arrive during base construction, before
                // InitializeGrid has created the current position.
                if(CurrentCellPos != null)
                    CurrentCellPos.Refresh();
                // Invalidating with true also invalidates every child panel, and base.Refresh then
                // forces the pending paint to run at once.
                Invalidate(true);
                base.Refresh();
            }
        }
        #endregion

        /// <summary>
        /// When false, OnValueModified raises no ValueModified event, which lets a caller change
        /// many values without one event per cell.
        /// </summary>
        public bool NotifyOnValueModified
        {
            get
            {
                return _notifyValueModified;
            }
            set
            {
                _notifyValueModified = value;
            }
        }

        public object GetClipboardData(Type destinationType)
        {
            if(destinationType == typeof(string))
            {
                return null;
            }
            return null;
        }

        #region Scroll bars
        /// <summary>
        /// Sets the horizontal range from the document width and the fixed-column area. LargeChange
        /// is the visible width of the table panel, and the value is pulled back when the view
        /// would run past the end.
        /// </summary>
        protected override void RecalcHScrollBar()
        {
            if(_hScroll != null)
            {
                // Math.Max keeps Maximum at 0 or above even if the document width is negative.
                _hScroll.Maximum = Math.Max(0, base.DocumentAreaSize.Width);
                // The minimum starts at the width of the fixed columns, so the scroll value is
                // measured in document coordinates that skip the frozen area.
                _hScroll.Minimum = Cells.FixedAreaSize.Width;

                // Before InitializeGrid has created the table panel, the page size is 0.
                _hScroll.LargeChange = Math.Max(0, this._tablePanel != null ? _tablePanel.ClientRectangle.Width : 0);
                _hScroll.SmallChange = Math.Max(0, this.SmallScroll.Width);

                // Example: document width 1000, fixed width 100, table width 400 and value 700
                // gives 700 + 400 > 1000, so the value becomes max(100, 600) = 600 and the last
                // page fills the panel. A value of 0 is left alone.
                if (_hScroll.Value + _hScroll.LargeChange > _hScroll.Maximum && _hScroll.Value != 0)
                    _hScroll.Value = Math.Max(_hScroll.Minimum, _hScroll.Maximum - _hScroll.LargeChange);
            }
        }

        /// <summary>
        /// Same rules as the horizontal bar, using document height, fixed-row height and the table
        /// panel height.
        /// </summary>
        protected override void RecalcVScrollBar()
        {
            if(_vScroll != null)
            {
                _vScroll.Maximum = Math.Max(0, base.DocumentAreaSize.Height);
                _vScroll.Minimum = Cells.FixedAreaSize.Height;

                _vScroll.LargeChange = Math.Max(0, this._tablePanel != null ?  _tablePanel.ClientRectangle.Height : 0);
                _vScroll.SmallChange = Math.Max(0, this.SmallScroll.Height);

                // Example: height 800, fixed 20, panel 300, value 600 gives 900 > 800, so the
                // value becomes max(20, 500) = 500.
                if (_vScroll.Value + _vScroll.LargeChange > _vScroll.Maximum && _vScroll.Value != 0)
                    _vScroll.Value = Math.Max(_vScroll.Minimum, _vScroll.Maximum - _vScroll.LargeChange);
            }
        }
        #endregion

        #region Update layout

        /// <summary>
        /// Keeps the scrollable document size equal to the cell collection's size each time rows or
        /// columns change size.
        /// </summary>
        private void Cells_DocumentSizeChanged(object sender, System.EventArgs e)
        {
            DocumentAreaSize = Cells.DocumentSize;
        }

        /// <summary>
        /// Lays out the four panels as a 2x2 split at the fixed-area size and then recomputes the
        /// scroll bars. It runs on every layout pass and each time the fixed area changes.
        /// </summary>
        public void OnControlsLayoutChanged()
        {
            Size fa = Cells.FixedAreaSize;
            
            // The scroll bars are refreshed first so that WorkingArea, which the panel sizes below
            // use, reflects the current bars.
            RefreshScrollBars();

            if (_topleftPanel != null)
            {
                // Example: fixed area 80x20 in a 500x300 working area gives top-left 80x20 at
                // (0,0), top 420x20 at (80,0), left 80x280 at (0,20) and table 420x280 at (80,20).
                _topleftPanel.Location = new Point(0, 0);
                _topleftPanel.Size = fa;
                // The corner is shown only when there are both fixed rows and fixed columns.
                _topleftPanel.Visible = (fa.Height > 0 && fa.Width > 0);
            }

            if (_topPanel != null)
            {
                _topPanel.Location = new Point(fa.Width, 0);
                _topPanel.Size = new Size(this.WorkingArea.Width - fa.Width, fa.Height);
                // The top panel shows only with fixed rows, and the left panel only with fixed
                // columns.
                _topPanel.Visible = (fa.Height > 0);
            }

            if (_leftPanel != null)
            {
                _leftPanel.Location = new Point(0, fa.Height);
                _leftPanel.Size = new Size(fa.Width, this.WorkingArea.Height - fa.Height);
                _leftPanel.Visible = (fa.Width > 0);
            }

            if (_tablePanel != null)
            {
                // The table always fills the rest of the working area below and to the right of
                // the fixed area.
                _tablePanel.Location = new Point(fa);
                _tablePanel.Size = new Size(this.WorkingArea.Width - fa.Width, this.WorkingArea.Height - fa.Height);
                _tablePanel.Visible = true;
            }

            Invalidate(true);
            // The scroll ranges are recalculated last because LargeChange reads the table panel's
            // new client size.
            RecalcScrollBars();
        }


        protected override void OnScrollPositionChanged(EventArgs e)
        {
            base.OnScrollPositionChanged(e);
        }

        /// <summary>
        /// Every layout pass, such as a resize, re-runs the panel split after the base layout.
        /// </summary>
        protected override void OnLayout(LayoutEventArgs levent)
        {
            base.OnLayout(levent);
            OnControlsLayoutChanged();
        }

        /// <summary>
        /// The scrollable area is the table panel only; the header panels take their scroll
        /// position from the panel logic, not from this rectangle.
        /// </summary>
        public override Rectangle ScrollableArea
        {
            get
            {
                return this._tablePanel.ClientRectangle;
            }
        }

        #endregion

        #region Panel management

        /// <summary>
        /// Chooses the panel by comparing the row and column with the fixed counts. Example: with 1
        /// fixed row and 2 fixed columns, (0,1) goes to the top-left panel, (0,5) to the top panel,
        /// (3,1) to the left panel and (3,5) to the table panel.
        /// </summary>
        public GridControlInternals.GridPanel PanelFromPosition(GridControlInternals.Position pos)
        {
            int cfixed = this.Cells.Columns.FixedCount;
            int rfixed = this.Cells.Rows.FixedCount;

            if (pos.Row < rfixed && pos.Column < cfixed)
            {
                return this._topleftPanel;
            }
            if (pos.Row < rfixed && pos.Column >= cfixed)
            {
                return this._topPanel;
            }
            if (pos.Row >= rfixed && pos.Column < cfixed)
            {
                return this._leftPanel;
            }
            if (pos.Row >= rfixed && pos.Column >= cfixed)
            {
                return this._tablePanel;
            }
            return null;
        }

        /// <summary>
        /// Hit-tests a point in this control's client coordinates against the Bounds of the visible
        /// panels, in the order top-left, top, left, table. It returns null for points outside all
        /// of them, such as over a scroll bar.
        /// </summary>
        public GridControlInternals.GridPanel PanelFromPoint(Point p)
        {
            //_topleftPanel
            if (this._topleftPanel.Visible)
            {
                Rectangle rect = _topleftPanel.Bounds;
                if (rect.Contains(p))
                {
                    return this._topleftPanel;
                }
            }
            //_topPanel
            if (this._topPanel.Visible)
            {
                Rectangle rect = _topPanel.Bounds;
                if (rect.Contains(p))
                {
                    return this._topPanel;
                }
            }
            //_leftPanel
            if (this._leftPanel.Visible)
            {
                Rectangle rect = _leftPanel.Bounds;
                if (rect.Contains(p))
                {
                    return this._leftPanel;
                }
            }
            //_tablePanel
            if (this._tablePanel.Visible)
            {
                Rectangle rect = _tablePanel.Bounds;
                if (rect.Contains(p))
                {
                    return this._tablePanel;
                }
            }

            return null;
        }

        #endregion

        #region Scrolling utils


        /// <summary>
        /// Reports whether a document rectangle is visible in any of the four panels. Each panel's
        /// client rectangle is mapped into document coordinates through that panel's scroll
        /// position and the zoom, and the results are combined with OR.
        /// </summary>
        public override bool IsRectVisible(Rectangle docRect, bool entirely)
        {
            bool result = false;
            //TopLeft panel
            Matrix m = Transformations.GetControlToDocumentMatrix(_topleftPanel.GetScrollPosition(), Zoom);
            Rectangle cliRect = Transformations.TransformRect(m, _topleftPanel.ClientRectangle);
            // With entirely set, one single panel must contain the whole rectangle; a cell split
            // across the top and table panels is not counted as entirely visible.
            if (entirely)
                result |= cliRect.Contains(docRect);
            else
                result |= (cliRect.IntersectsWith(docRect));

            //Top panel
            m = Transformations.GetControlToDocumentMatrix(_topPanel.GetScrollPosition(), Zoom);
            cliRect = Transformations.TransformRect(m, _topPanel.ClientRectangle);
            if (entirely)
                result |= cliRect.Contains(docRect);
            else
                result |= (cliRect.IntersectsWith(docRect));

            //Left panel
            m = Transformations.GetControlToDocumentMatrix(_leftPanel.GetScrollPosition(), Zoom);
            cliRect = Transformations.TransformRect(m, _leftPanel.ClientRectangle);
            if (entirely)
                result |= cliRect.Contains(docRect);
            else
                result |= (cliRect.IntersectsWith(docRect));
            
            //Table panel
            m = Transformations.GetControlToDocumentMatrix(_tablePanel.GetScrollPosition(), Zoom);
            cliRect = Transformations.TransformRect(m, _tablePanel.ClientRectangle);
            if (entirely)
                result |= cliRect.Contains(docRect);
            else
                result |= (cliRect.IntersectsWith(docRect));
            
            return result;
        }
        #endregion

        #region Painting

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint (e);
        }

        #endregion

        #region Panels

        public void OnPanelPaint(GridPanel senderPanel, PaintEventArgs e)
        {
        }
        #endregion

        #region Cells and Current cell management

        /// <summary>
        /// Created on first access. After that the getter never returns null, so the null checks in
        /// Columns and Rows never yield null.
        /// </summary>
        public CellsCollection Cells
        {
            get
            {
                if (this._cells == null)
                    this._cells = new CellsCollection(this);
                    
                return this._cells; 
            }
        }

        public Selections Selections        { get { return _selections; } }

        public ColInfoCollection Columns    { get { return (Cells == null? null : Cells.Columns); } }
        public RowInfoCollection Rows       { get { return (Cells == null? null : Cells.Rows); } }

		public bool _readOnly = false;
		/// <summary>
		/// Only a real change calls OnReadOnlyChange, so setting the same value again raises no
		/// event.
		/// </summary>
		public bool ReadOnly 
		{
			get
			{
				return _readOnly;
			}
			set
			{
				if (value != _readOnly)
				{
					_readOnly = value;
					OnReadOnlyChange();
				}
			}
		}

        #region Events Proxy
        /// <summary>
        /// Becoming read-only asks all editors to stop without forcing them, and the result is
        /// ignored, so an editor that refuses can stay open. The event is then raised and every
        /// panel is repainted.
        /// </summary>
        public virtual void OnReadOnlyChange()
        {
            if (ReadOnly)
                StopAllEditors();
            ReadOnlyChanged?.Invoke(this, new EventArgs());
            Invalidate(true);
        }

        /// <summary>
        /// The changed cell, not the grid, is passed as the event sender.
        /// </summary>
        public virtual void OnValueModified(GridControlInternals.ICell sender)
        {
            if (_notifyValueModified)
                ValueModified?.Invoke(sender, new EventArgs());
        }

        /// <summary>
        /// These two hooks only forward to subscribers; the edit-init and edit-stop arguments let a
        /// handler inspect or change the edit start and finish.
        /// </summary>
        public virtual void OnBeforeCellValueEdit(ICell sender, GridControlInternals.CellEditInitArgs e)
        {
            if (BeforeCellValueEdit != null)
                BeforeCellValueEdit(sender, e);
        }

        public virtual void OnAfterCellValueEdit(ICell sender, GridControlInternals.CellEditStopArgs e)
        {
            if (AfterCellValueEdit != null)
                AfterCellValueEdit(sender, e);
        }
        #endregion

        #region Events Handlers

        /// <summary>
        /// Runs when the number of fixed rows or columns changes: it re-lays out the panels first,
        /// so the panel sizes match the new fixed area.
        /// </summary>
        private void Cells_FixedAreaSizeChanged(object sender, System.EventArgs e)
        {
            this.OnControlsLayoutChanged();

            // If the current cell now falls inside the frozen rows, its position is set again with
            // an Up orientation hint; the Left hint is used for frozen columns.
            if (this.CurrentCellPos.Row < this.Cells.Rows.FixedCount)
                CurrentCellPos.SetPosition(CurrentCellPos.GetPosition(), Orientations.Up);

            if (this.CurrentCellPos.Column < this.Cells.Columns.FixedCount)
                CurrentCellPos.SetPosition(CurrentCellPos.GetPosition(), Orientations.Left);

            // Raised last so that listeners see the scroll state after the relayout.
            OnScrollPositionChanged(EventArgs.Empty);
        }
        #endregion

        #region Editors management
        /// <summary>
        /// Opens an editor over a cell in the panel that owns its position. The cell's document
        /// rectangle is rounded up with Point.Ceiling and mapped through that panel's scroll
        /// position and zoom, so the editor covers the cell as drawn.
        /// </summary>
        public void StartEdit(GridControlInternals.ICell cell, GridControlInternals.ICellEditor cellEditor)
        {
            GridControlInternals.Position pos = GridControlInternals.Position.Empty;
            // A null cell gives Position.Empty, which is also stored as the editor's position.
            if (cell != null) pos = cell.Position;
            cellEditor.CellPosition = pos;
            GridPanel panel = PanelFromPosition(pos);
            // Example: Left 10.2, width 50, Top 30, height 20 gives corners (11,30) and (61,50)
            // after Ceiling, so the size is 50x20 in document units before scaling.
            PointF cellTopLeft = new PointF(this.Cells.Columns[pos.Column].Left,
                this.Cells.Rows[pos.Row].Top);
            PointF cellBottomRight = new PointF(cellTopLeft.X + this.Cells.Columns[pos.Column].Width,
                cellTopLeft.Y + this.Cells.Rows[pos.Row].Height);
            Point[] pts = new Point[] { Point.Ceiling(cellTopLeft), Point.Ceiling(cellBottomRight) };
            // Both corners are transformed, so the size computed from them already includes the
            // zoom.
            Matrix m = Transformations.GetDocumentToControlMatrix(panel.GetScrollPosition(), Zoom);
            m.TransformPoints(pts);
            cellEditor.LocationEditor = pts[0];
            cellEditor.SizeEditor = new Size(pts[1].X - pts[0].X, pts[1].Y - pts[0].Y);
            // The editor is registered with the panel before it is shown and focused, so
            // GetCellEditors, StopEdit and DistributeFocus can find it while it is open.
            panel.CellEditors.Add(cellEditor);
            cellEditor.ShowEditor();
            cellEditor.FocusEditor();
        }

        public bool StopAllEditors()
        {
            return StopAllEditors(false, false);
        }

        /// <summary>
        /// Asks the panels in the order left, top, top-left, table. The &amp;&amp; stops at the
        /// first panel whose editors refuse, so later panels are not asked and keep their editors
        /// open.
        /// </summary>
        public bool StopAllEditors(bool forceClosing, bool cancelEdit)
        {
            bool result = true;
            result = result && this._leftPanel.StopAllEditors(forceClosing, cancelEdit);
            result = result && this._topPanel.StopAllEditors(forceClosing, cancelEdit);
            result = result && this._topleftPanel.StopAllEditors(forceClosing, cancelEdit);
            result = result && this._tablePanel.StopAllEditors(forceClosing, cancelEdit);
            return result;
        }

        /// <summary>
        /// Tries to stop every editor at the given position. Unlike StopAllEditors it keeps going
        /// after a refusal and returns false if any editor stayed open; with no editors it returns
        /// true.
        /// </summary>
        public bool StopEdit(GridControlInternals.Position cellPosition, KeyEventArgs e)
        {
            GridControlInternals.ICellEditor[] cellEditors = GetCellEditors(cellPosition);
            bool result = true;
            if (cellEditors != null && cellEditors.Length > 0)
            {
                foreach (GridControlInternals.ICellEditor ce in cellEditors)
                    if (!StopEdit(ce, e))
                        result = false;
            }

            return result;
        }

        /// <summary>
        /// Gives focus to an open editor, looking in the table panel first, then left, top and
        /// top-left. If none is open, focus goes to the hidden panel so keys still reach the grid.
        /// </summary>
        public void DistributeFocus()
        {
            if (_tablePanel.CellEditors.Count > 0)
            {
                ((Control)_tablePanel.CellEditors[0]).Focus();
                return;
            }
            else if (_leftPanel.CellEditors.Count > 0)
            {
                ((Control)_leftPanel.CellEditors[0]).Focus();
                return;
            }
            else if (_topPanel.CellEditors.Count > 0)
            {
                ((Control)_topPanel.CellEditors[0]).Focus();
                return;
            }
            else if (_topleftPanel.CellEditors.Count > 0)
            {
                ((Control)_topleftPanel.CellEditors[0]).Focus();
                return;
            }

            _hiddenFocusPanel.Focus();
            return;
        }

        /// <summary>
        /// Collects the open editors of all panels into one typed array, in the order table, top,
        /// left, top-left. The array is empty when no editor is open.
        /// </summary>
        public GridControlInternals.ICellEditor[] GetCellEditors()
        {
            ArrayList al = new ArrayList();
            foreach (GridControlInternals.ICellEditor ce in _tablePanel.CellEditors.Values)
            {
                al.Add(ce);
            }
            foreach (GridControlInternals.ICellEditor ce in _topPanel.CellEditors.Values)
            {
                al.Add(ce);
            }
            foreach (GridControlInternals.ICellEditor ce in _leftPanel.CellEditors.Values)
            {
                al.Add(ce);
            }
            foreach (GridControlInternals.ICellEditor ce in _topleftPanel.CellEditors.Values)
            {
                al.Add(ce);
            }
            return (GridControlInternals.ICellEditor[])al.ToArray(typeof(GridControlInternals.ICellEditor));
        }

        /// <summary>
        /// Same traversal as GetCellEditors but keeps only editors whose CellPosition equals the
        /// given position, so more than one editor may be returned for one cell.
        /// </summary>
        public GridControlInternals.ICellEditor[] GetCellEditors(GridControlInternals.Position cellPosition)
        {
            ArrayList al = new ArrayList();
            foreach (GridControlInternals.ICellEditor ce in _tablePanel.CellEditors.Values)
            {
                if (ce.CellPosition == cellPosition)
                    al.Add(ce);
            }
            foreach (GridControlInternals.ICellEditor ce in _topPanel.CellEditors.Values)
            {
                if (ce.CellPosition == cellPosition)
                    al.Add(ce);
            }
            foreach (GridControlInternals.ICellEditor ce in _leftPanel.CellEditors.Values)
            {
                if (ce.CellPosition == cellPosition)
                    al.Add(ce);
            }
            foreach (GridControlInternals.ICellEditor ce in _topleftPanel.CellEditors.Values)
            {
                if (ce.CellPosition == cellPosition)
                    al.Add(ce);
            }
            return (GridControlInternals.ICellEditor[])al.ToArray(typeof(GridControlInternals.ICellEditor));
        }

        /// <summary>
        /// Lets the cell's behavior decide whether editing ends. The key that triggered the stop
        /// travels in the arguments, and the behavior sets FinishEdit; when the behavior leaves
        /// FinishEdit false, the editor stays open and false is returned.
        /// </summary>
        public bool StopEdit(GridControlInternals.ICellEditor cellEditor, KeyEventArgs ke)
        {
            GridControlInternals.CellEditStopArgs args = new GridControlInternals.CellEditStopArgs(ke.KeyData);
            Cells[cellEditor.CellPosition].CellBehavior.OnStopEditing(cellEditor, args);
            // On finish the editor is hidden, removed from the first panel whose collection holds
            // its EditorID, focus returns to the hidden panel, and the grid repaints to show the
            // new value.
            if (args.FinishEdit)
            {
                cellEditor.HideEditor();
                if (_tablePanel.CellEditors.ContainsKey(cellEditor.EditorID))
                    _tablePanel.CellEditors.Remove(cellEditor.EditorID);
                else if (_topPanel.CellEditors.ContainsKey(cellEditor.EditorID))
                    _topPanel.CellEditors.Remove(cellEditor.EditorID);
                else if (_leftPanel.CellEditors.ContainsKey(cellEditor.EditorID))
                    _leftPanel.CellEditors.Remove(cellEditor.EditorID);
                else if (_topleftPanel.CellEditors.ContainsKey(cellEditor.EditorID))
                    _topleftPanel.CellEditors.Remove(cellEditor.EditorID);
                _hiddenFocusPanel.Focus();
                Invalidate(true);
                return true;
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Asks each open editor's cell behavior to refresh its editor, for example after a scroll
        /// or value change.
        /// </summary>
        public void RefreshEditors()
        {
            GridControlInternals.ICellEditor[] cellEditors = GetCellEditors();
            if (cellEditors != null)
            {
                foreach (GridControlInternals.ICellEditor ce in cellEditors)
                {
                    Cells[ce.CellPosition].CellBehavior.RefreshEditor();
                }
            }
        }
        #endregion

        #region Events redirects
        /// <summary>
        /// The redirect methods below forward panel input to the target cell's behavior. Input with
        /// no cell under it (null) is ignored.
        /// </summary>
        public virtual void OnCellKeyDown(GridControlInternals.GridPanel senderControl, GridControlInternals.ICell targetCell, KeyEventArgs e)
        {
            if (targetCell != null)
                targetCell.CellBehavior.OnKeyDown(senderControl, e);
        }

        public virtual void OnCellKeyUp(GridControlInternals.GridPanel senderControl, GridControlInternals.ICell targetCell, KeyEventArgs e)
        {
            if (targetCell != null)
                targetCell.CellBehavior.OnKeyUp(senderControl, e);
        }

        public virtual void OnCellKeyPress(GridControlInternals.GridPanel senderControl, GridControlInternals.ICell targetCell, KeyPressEventArgs e)
        {
            if (targetCell != null)
                targetCell.CellBehavior.OnKeyPress(senderControl, e);
        }

        /// <summary>
        /// After the behavior runs, the cursor is refreshed in all panels and the sending panel
        /// shows the cell's tooltip; leaving the cell resets the tooltip.
        /// </summary>
        public virtual void OnCellMouseEnter(GridControlInternals.GridPanel senderControl, GridControlInternals.ICell targetCell, EventArgs e)
        {
            if (targetCell != null)
            {
                targetCell.CellBehavior.OnMouseEnter(senderControl, e);
                UpdateCursor();
                senderControl.SetToolTip(targetCell.ToolTip);
            }
        }

        public virtual void OnCellMouseLeave(GridControlInternals.GridPanel senderControl, GridControlInternals.ICell targetCell, EventArgs e)
        {
            if (targetCell != null)
            {
                targetCell.CellBehavior.OnMouseLeave(senderControl, e);
                UpdateCursor();
                senderControl.ResetToolTip();
            }
        }

        public virtual void OnCellMouseMove(GridControlInternals.GridPanel senderControl, GridControlInternals.ICell targetCell, GridControlInternals.MouseEventArgsCell e)
        {
            if (targetCell != null)
                targetCell.CellBehavior.OnMouseMove(senderControl, e);
        }

        public virtual void OnCellMouseDown(GridControlInternals.GridPanel senderControl, GridControlInternals.ICell targetCell, GridControlInternals.MouseEventArgsCell e)
        {
            if (targetCell != null)
                targetCell.CellBehavior.OnMouseDown(senderControl, e);
        }

        public virtual void OnCellMouseUp(GridControlInternals.GridPanel senderControl, GridControlInternals.ICell targetCell, GridControlInternals.MouseEventArgsCell e)
        {
            if (targetCell != null)
                targetCell.CellBehavior.OnMouseUp(senderControl, e);
        }

        public virtual void OnCellMouseClick(GridControlInternals.GridPanel senderControl, GridControlInternals.ICell targetCell, GridControlInternals.MouseEventArgsCell e)
        {
            if (targetCell != null)
                targetCell.CellBehavior.OnMouseClick(senderControl, e);
        }

        public virtual void OnCellMouseDoubleClick(GridControlInternals.GridPanel senderControl, GridControlInternals.ICell targetCell, GridControlInternals.MouseEventArgsCell e)
        {
            if (targetCell != null)
                targetCell.CellBehavior.OnMouseDoubleClick(senderControl, e);
        }

        /// <summary>
        /// Outside any cell the drag effect is set to None, so a drop is refused there.
        /// </summary>
        public virtual void OnCellMouseDragOver(GridControlInternals.GridPanel senderControl, GridControlInternals.ICell targetCell, GridControlInternals.DragEventArgsCell e)
        {
            if (targetCell != null)
                targetCell.CellBehavior.OnDragOver(senderControl, e);
            else
                e.Effects = DragDropEffects.None;
        }

        public virtual void OnCellMouseDragEnter(GridControlInternals.GridPanel senderControl, GridControlInternals.ICell targetCell, System.EventArgs e)
        {
            if (targetCell != null)
                targetCell.CellBehavior.OnDragEnter(senderControl, e);
        }

        public virtual void OnCellMouseDragLeave(GridControlInternals.GridPanel senderControl, GridControlInternals.ICell targetCell, System.EventArgs e)
        {
            if (targetCell != null)
                targetCell.CellBehavior.OnDragLeave(senderControl, e);
        }

        public virtual void OnCellMouseDragDrop(GridControlInternals.GridPanel senderControl, GridControlInternals.ICell targetCell, GridControlInternals.DragEventArgsCell e)
        {
            if (targetCell != null)
                targetCell.CellBehavior.OnDragDrop(senderControl, e);
        }


        #endregion

        #region Event Handlers (Controls)

        /// <summary>
        /// Focus that lands on the grid control itself is passed straight to the hidden panel,
        /// which is the control that handles keys.
        /// </summary>
        protected override void OnGotFocus(EventArgs e)
        {
            base.OnGotFocus (e);
            _hiddenFocusPanel.Focus();
        }

        public virtual void ControlGotFocus()
        {
        }
        #endregion

        #endregion

        #endregion

        #region Current cell management

        /// <summary>
        /// Provides access to the current cell position.
        /// </summary>
        public GridControlInternals.CurrentCellPosition CurrentCellPos => _currentCellPos;
        #endregion
 
        #region Images and Image lists management

        public System.Windows.Forms.ImageList ImageList { get { return _imageList; } set { _imageList = value; } }

        #endregion

        /// <summary>
        /// The drop setting is copied to the four cell panels so they can raise the drag events
        /// that the redirect methods forward; the hidden panel is not changed.
        /// </summary>
        public override bool AllowDrop
        {
            get
            {
                return base.AllowDrop;
            }
            set
            {
                base.AllowDrop = value;
                this._topleftPanel.AllowDrop = value;
                this._topPanel.AllowDrop = value;
                this._leftPanel.AllowDrop = value;
                this._tablePanel.AllowDrop = value;
            }
        }

        private bool _generateContextMenu = true;
        /// <summary>
        /// When false, the selections, column, row and cell add no items, and the menu shows only
        /// if a ContextMenuPopup handler adds items.
        /// </summary>
        public bool GenerateContextMenu
        {
            get
            {
                return _generateContextMenu;
            }
            set
            {
                _generateContextMenu = value;
            }
        }

        /// <summary>
        /// Turns a mouse point in the sending panel's coordinates into a cell position and hands it
        /// to the position overload. Point.Empty (0,0) is taken as no mouse location and gives
        /// Position.Empty.
        /// </summary>
        internal virtual void OnContextMenuPopup(GridControlInternals.GridPanel senderPanel, Point mousePos, Point menuPos)
        {
            GridControlInternals.Position mouseCellPos = GridControlInternals.Position.Empty;
            //Find mouse cell position
            if (mousePos != Point.Empty)
            {
                Point[] pts = new Point[] { mousePos };
                // The panel's own scroll position is used, so a click in a frozen header maps to
                // the right fixed cell.
                Matrix m = Transformations.GetControlToDocumentMatrix(senderPanel.GetScrollPosition(), Zoom);
                m.TransformPoints(pts);
                mouseCellPos = Cells.PositionByPoint(pts[0]);
            }
            OnContextMenuPopup(senderPanel, mouseCellPos, menuPos);
        }

        /// <summary>
        /// Builds a fresh menu on each popup. Items are added by the selections (when any exist),
        /// then the column, the row and the cell under the mouse. ContextMenuPopup handlers see the
        /// result last, and the menu is shown only if it holds items.
        /// </summary>
        internal virtual void OnContextMenuPopup(GridControlInternals.GridPanel senderPanel, GridControlInternals.Position mouseCellPos, Point menuPos)
        {
            //Find cell for menu
            GridControlInternals.ICell mouseCell = null;
            // Only a position inside the full cell range yields a cell, so Position.Empty or a
            // click past the last row gives no cell-specific items.
            if (Cells.FullRange.Contains(mouseCellPos))
                mouseCell = Cells[mouseCellPos];

            ContextMenuEx contextMenu = new ContextMenuEx();
            if (_generateContextMenu)
            {
                if (Selections.Count > 0)
                    Selections.OnContextMenuPopup(senderPanel, mouseCellPos, contextMenu);
                if (mouseCell != null)
                {
                    // The menu goes by ref to the column, row and cell, so each may add items or
                    // replace the menu object.
                    Cells.Columns[mouseCellPos.Column].OnContextMenuPopup(senderPanel, mouseCellPos, ref contextMenu);
                    Cells.Rows[mouseCellPos.Row].OnContextMenuPopup(senderPanel, mouseCellPos, ref contextMenu);
                    mouseCell.CellBehavior.OnContextMenuPopup(senderPanel, mouseCellPos, ref contextMenu);
                }
            }

            ContextMenuPopup?.Invoke(this, new ContextMenuPopupEventArgs(contextMenu, mouseCellPos));

            // The popup is placed at menuPos converted from the panel's coordinates to screen
            // coordinates.
            if (contextMenu != null && contextMenu.MenuItems.Count > 0)
                contextMenu.TrackPopup(senderPanel.PointToScreen(menuPos));
        }

        /// <summary>
        /// Setting the cursor on the grid pushes it to all four panels, which otherwise keep their
        /// own cursors.
        /// </summary>
        public override Cursor Cursor
        {
            get
            {
                return base.Cursor;
            }
            set
            {
                base.Cursor = value;
                UpdateCursor();
            }
        }

        /// <summary>
        /// Updates cursor in all panels.
        /// </summary>
        public virtual void UpdateCursor()
        {
            this._leftPanel.UpdateCursor();
            this._topPanel.UpdateCursor();
            this._topleftPanel.UpdateCursor();
            this._tablePanel.UpdateCursor();
        }

        /// <summary>
        /// Any move of the current cell repaints the grid and all panels so the old and new
        /// highlight are redrawn.
        /// </summary>
        private void _currentCellPos_PositionChanged(object sender, EventArgs e)
        {
            Invalidate(true);
        }

        /// <summary>
        /// Encode position to right format to send to Windows API routine.
        /// </summary>
        /// <param name="pos"></param>
        /// <returns></returns>
        public static int PositionToInt(GridControlInternals.Position pos)
        {
            // The column goes in the high 16 bits and the row in the low 16 bits. Example: column
            // 3, row 5 gives 3 * 65536 + 5 = 196613. The value decodes back correctly only when
            // the row lies in 0..65535.
            return (pos.Column << 16) + pos.Row;
        }
        /// <summary>
        /// Decode position from integer value that represents Windows API position struct.
        /// </summary>
        /// <param name="pos"></param>
        /// <returns></returns>
        public static GridControlInternals.Position IntToPosition(int pos)
        {
            // The low 16 bits are passed as the first Position argument and the high bits as the
            // second. Example: 196613 gives 196613 & 0xFFFF = 5 and 196613 >> 16 = 3, so row 5,
            // column 3 again.
            return new GridControlInternals.Position(pos & 0xFFFF, pos >> 16);
        }

        /// <summary>
        /// Returns false without scrolling for an invalid position; otherwise scrolls so the cell's
        /// rectangle, rounded outwards, is displayed and returns the result of that scroll.
        /// </summary>
        public bool EnsureVisible(GridControlInternals.Position pos)
        {
            return Cells.IsValidPosition(pos) && 
                ScrollToDisplayRect(Rectangle.Ceiling(Cells.CellRectangle(pos)));
        }

        public bool EnsureVisibleRow(int row)
        {
            if (Cells.Rows.IsIndexValid(row))
            {
                // The rectangle spans x from 0 across the total column width, so only the vertical
                // placement of the row matters to ScrollToDisplayRow.
                Rectangle rect = Rectangle.Ceiling(new RectangleF(0, Rows[row].Top, Columns.Width, Rows[row].Height));
                return ScrollToDisplayRow(rect);
            }
            return false;
        }

        /// <summary>
        /// Custom message identifiers that WndProc answers. The position in WParam uses the
        /// PositionToInt packing, and results are usually 1 or 0, with -1 for failure.
        /// </summary>
        private const int WM_GETCURRENTPOSITION = 4945;
        private const int WM_SETCURRENTPOSITION = 4994;
        private const int WM_GETCELLTEXT = 4947;
        private const int WM_GETCELLTOOLTIP = 4948;
        private const int WM_GETCELLRECT = 4950;
        private const int WM_GETROWCOUNT = 4951;
        private const int WM_GETCOLCOUNT = 4952;
        private const int WM_GETROWHIDDEN = 4953;
        private const int WM_GETCOLHIDDEN = 4954;
        private const int WM_GETCELLSELECTED = 4955;
        private const int WM_GETCELLREADONLY = 4956;
        private const int WM_GETCELLHIERARCHYLEVEL = 4957;
        private const int WM_GETCELLEXPANDED = 4958;
        private const int WM_GETCELLHIERARCHICAL = 4959;
        private const int WM_GETCOLUMNWIDTH = 4960;
        private const int WM_SETCOLUMNWIDTH = 4961;

        /// <summary>
        /// Answers the custom messages from the constants above, packing positions with
        /// PositionToInt and IntToPosition; each handled case returns without calling the base.
        /// Other messages go to the base procedure.
        /// </summary>
        protected override void WndProc(ref Message m)
        {
            switch (m.Msg)
            {
                // The current position is returned packed in Result, with the column in the high
                // half and the row in the low half.
                case WM_GETCURRENTPOSITION:
                    GridControlInternals.Position pos = CurrentCellPos.GetPosition();
                    int result = PositionToInt(pos);
                    m.Result = new IntPtr(result);
                    return;

                // Result is 1 only when SetPosition kept exactly the requested position, and only
                // then is the cell scrolled into view. If the current position adjusted it, Result
                // is 0.
                case WM_SETCURRENTPOSITION:
                    GridControlInternals.Position newPos = IntToPosition((int)m.WParam);
                    GridControlInternals.Position setPos = CurrentCellPos.SetPosition(newPos);
                    if (newPos == setPos)
                    {
                        m.Result = new IntPtr(1);
                        EnsureVisible(CurrentCellPos.GetPosition());
                    }
                    else
                        m.Result = new IntPtr(0);
                    return;

                // Copies the cell's text into the caller's buffer at LParam through
                // Marshal.StructureToPtr. Any exception, such as an invalid position, gives Result
                // 0 here, while the tooltip message uses -1.
                case WM_GETCELLTEXT:
                    try
                    {
                        GridControlInternals.Position curPos = IntToPosition((int)m.WParam);
                        STRINGBUFFER250 res = new STRINGBUFFER250();
                        string str = Cells[curPos].Text;
                        res.SzText = str;
                        // The caller must supply memory at LParam large enough for
                        // STRINGBUFFER250; fDeleteOld is true, so the old contents of that memory
                        // are released first.
                        Marshal.StructureToPtr(res, m.LParam, true);
                        m.Result = new IntPtr(1);
                    }
                    catch
                    {
                        m.Result = new IntPtr(0);
                    }
                    return;

                case WM_GETCELLTOOLTIP:
                    try
                    {
                        GridControlInternals.Position curPos = IntToPosition((int)m.WParam);
                        STRINGBUFFER250 res = new STRINGBUFFER250();
                        string str = Cells[curPos].ToolTip;
                        res.SzText = str;
                        Marshal.StructureToPtr(res, m.LParam, true);
                        m.Result = new IntPtr(1);
                    }
                    catch
                    {
                        m.Result = new IntPtr(-1);
                    }
                    return;

                // An invalid position is reported as not selected (0), not as -1.
                case WM_GETCELLSELECTED:
                    {
                        GridControlInternals.Position curPos = IntToPosition((int)m.WParam);
                        bool itemSelected = false;
                        if (Cells.IsValidPosition(curPos))
                        {
                            itemSelected = Selections.Contains(curPos);
                        }
                        m.Result = new IntPtr(itemSelected ? 1 : 0);
                    }
                    return;
                // An invalid position is reported as not read-only (0).
                case WM_GETCELLREADONLY:
                    {
                        GridControlInternals.Position curPos = IntToPosition((int)m.WParam);
                        bool itemReadOnly = false;
                        if (Cells.IsValidPosition(curPos))
                        {
                            itemReadOnly = Cells[curPos].ReadOnly;
                        }
                        m.Result = new IntPtr(itemReadOnly ? 1 : 0);
                    }
                    return;
                // The counts include every row and column, hidden and fixed ones among them.
                case WM_GETROWCOUNT:
                    m.Result = new IntPtr((int)Rows.Count);
                    return;
                case WM_GETCOLCOUNT:
                    m.Result = new IntPtr((int)Columns.Count);
                    return;
                // The hidden-state messages return 1 or 0 for a valid index and -1 for an invalid
                // index or an exception.
                case WM_GETCOLHIDDEN:
                    try
                    {
                        int col = (int)m.WParam;
                        if (Columns.IsIndexValid(col))
                        {
                            m.Result = new IntPtr(Columns[col].Hidden ? 1 : 0);
                        }
                        else
                            m.Result = new IntPtr(-1);
                    }
                    catch
                    {
                        m.Result = new IntPtr(-1);
                    }
                    return;
                case WM_GETROWHIDDEN:
                    try
                    {
                        int row = (int)m.WParam;
                        if (Rows.IsIndexValid(row))
                        {
                            m.Result = new IntPtr(Rows[row].Hidden ? 1 : 0);
                        }
                        else
                            m.Result = new IntPtr(-1);
                    }
                    catch
                    {
                        m.Result = new IntPtr(-1);
                    }
                    return;

                    //Result hierarchy level (ICellHierarchical). -1 if fail
                case WM_GETCELLHIERARCHYLEVEL:
                    {
                        // Valid cells that are not hierarchical report level 0, invalid positions
                        // report -1, and exceptions also give -1.
                        int hlevel = 0;
                        try
                        {
                            GridControlInternals.Position curPos = IntToPosition((int)m.WParam);
                            if (Cells.IsValidPosition(curPos))
                            {
                                if (Cells[curPos] is GridControlInternals.ICellHierarchical)
                                    hlevel = ((GridControlInternals.ICellHierarchical)Cells[curPos]).HierarchyLevel;
                            }
                            else
                                hlevel = -1;
                        }
                        catch
                        {
                            hlevel = -1;
                        }
                        m.Result = new IntPtr(hlevel);
                    }
                    return;

                    //True if expanded, False otherwise (ICellHierarchical). -1 if fail
                case WM_GETCELLEXPANDED:
                    {
                        // Starts at 1, so a valid cell that is not hierarchical reports expanded;
                        // invalid positions or exceptions give -1.
                        int expanded = 1;
                        try
                        {
                            GridControlInternals.Position curPos = IntToPosition((int)m.WParam);
                            if (Cells.IsValidPosition(curPos))
                            {
                                if (Cells[curPos] is GridControlInternals.ICellHierarchical)
                                    expanded = ((GridControlInternals.ICellHierarchical)Cells[curPos]).Expanded ? 1 : 0;
                            }
                            else
                                expanded = -1;
                        }
                        catch
                        {
                            expanded = -1;
                        }
                        m.Result = new IntPtr(expanded);
                    }
                    return;
                case WM_GETCELLHIERARCHICAL:
                    {
                        // Returns 1 for hierarchical cells, 0 for other valid cells and -1 for
                        // invalid positions or exceptions.
                        int hierarchical = 0;
                        try
                        {
                            GridControlInternals.Position curPos = IntToPosition((int)m.WParam);
                            if (Cells.IsValidPosition(curPos))
                            {
                                if (Cells[curPos] is GridControlInternals.ICellHierarchical)
                                    hierarchical = 1;
                            }
                            else
                                hierarchical = -1;
                        }
                        catch
                        {
                            hierarchical = -1;
                        }
                        m.Result = new IntPtr(hierarchical);
                    }
                    return;
                // The width is truncated to an int; an invalid index gives -1.
                case WM_GETCOLUMNWIDTH:
                    {
                        int colIdx = (int)m.WParam;
                        int result1 = -1;
                        if (Cells.Columns.IsIndexValid(colIdx))
                        {
                            result1 = (int)Cells.Columns[colIdx].Width;
                        }
                        m.Result = new IntPtr(result1);
                    }
                    return;
                case WM_SETCOLUMNWIDTH:
                    {
                        int colIdx = (int)m.WParam;
                        int width = (int)m.LParam;
                        // Widths of 0 or less are refused with -1.
                        if (Cells.Columns.IsIndexValid(colIdx) && width > 0)
                        {
                            Cells.Columns[colIdx].Width = width;
                            // The width is read back after assignment because the column may store
                            // a different value; success (1) is reported only when it matches the
                            // request.
                            if (Cells.Columns[colIdx].Width == width)
                            {
                                m.Result = new IntPtr(1);
                                return;
                            }
                        }
                        m.Result = new IntPtr(-1);
                    }
                    return;
                // Builds the cell rectangle in document units, maps it to control coordinates and
                // writes it as a RECT into the caller's memory at LParam. Any exception, such as
                // an out-of-range position, gives -1.
                case WM_GETCELLRECT:
                    try
                    {
                        //Get cell rect
                        GridControlInternals.Position curPos = IntToPosition((int)m.WParam);
                        Rectangle cellRect = new Rectangle((int)Cells.Columns[curPos.Column].Left,
                            (int)Cells.Rows[curPos.Row].Top,
                            (int)Cells.Columns[curPos.Column].Width,
                            (int)Cells.Rows[curPos.Row].Height);
                        // This mapping uses the grid's own ScrollPosition and Zoom, not the scroll
                        // position of the panel that shows the cell.
                        cellRect = Transformations.TransformRect(
                            Transformations.GetDocumentToControlMatrix(
                            ScrollPosition, Zoom),
                            cellRect);

                        RECT r = new RECT(cellRect);
                        Marshal.StructureToPtr(r, m.LParam, true);
                        m.Result = new IntPtr(1);
                    }
                    catch
                    {
                        m.Result = new IntPtr(-1);
                    }
                    return;
            }
            // Every message not handled above, including all standard window messages, goes to the
            // base procedure.
            base.WndProc(ref m);
        }
    }
}
