/*
 * Describes one grid column: its width, left offset, hidden state, sorting settings and a template
 * cell, and links back to its owning CellsCollection through Cells. The Width and Hidden setters
 * call Cells.Columns.Recalc, so the collection is told about changes. Left is stored as given, and
 * Right is derived from it. Context menu actions for hide, show all, remove and best width all
 * work through the same Cells back-reference, so Cells must be set before they run.
 */
using System;
using System.Drawing;

namespace ComCtrlsNet.GridControlInternals
{
	public class ColumnInfoBase : IColumnInfo {
		protected CellsCollection _cells;
		protected string  _id;
		protected float   _width     = 100; 
		protected float   _left;
		protected ICell   _defaultCell;
		protected bool    _hidden;
		protected string  _errorDescription;
		protected int    _index;
		protected object _tag;
		protected int _sortingPriority;
		protected SortingFlags _sortingFlags;
		protected bool    _sortable = true;
		protected bool    _sizable  = true;

		public ColumnInfoBase() {}

		public ColumnInfoBase(float width) {
			_width = width;
		}

		public ColumnInfoBase(float width, string id) : this(width) {
			_id = id;
		}

		public ColumnInfoBase(float width, string id, ICell cellTemplate) : this(width, id)  {
			_defaultCell = cellTemplate;
		}

		/// <summary>
		/// Shares the template's _cells reference but clones its default cell. Sorting priority,
		/// sorting flags and error description keep their default values.
		/// </summary>
		public ColumnInfoBase(ColumnInfoBase template) {
			_left			= template._left;
			_width			= template._width;
			_cells			= template._cells;
			if (template._defaultCell != null)
				_defaultCell = template._defaultCell.Clone();
			_id				= template._id;
			_hidden			= template._hidden;
			_index			= template._index;
			_tag			= template._tag;
			_sortable       = template._sortable;
			_sizable        = template._sizable;
		}

		public string ID { 
			get {
				// Without an explicit id, the column's position in Cells.Columns is used, so the
				// third column reports "2". A column with no Cells reports null.
				if (_id != null)
					return _id;
				if (this.Cells == null)
					return null; 
				return this.Cells.Columns.IndexOf(this).ToString();
			} 
			set {
				_id = value;
			}
		}

		public float Width {
			get { 
				return _width; 
			} 
			set {
				// Negative widths are clamped to 0, so -5 becomes 0. Recalc runs only when the
				// column is attached to a collection.
				_width = Math.Max(value, 0); 
				if (this.Cells != null)
					this.Cells.Columns.Recalc();
			}
		}

		public ICell DefaultCell  { 
			get { return _defaultCell; } 
			set { _defaultCell = value; }}

		public object Tag  { 
			get { return _tag; } 
			set { _tag = value; }}

		public CellsCollection Cells { 
			get { return _cells; } 
			set { _cells = value; }}

		public virtual IColumnInfo Clone() {
			return new ColumnInfoBase(this);
		}

		#region ColumnInfo Members

		public float Left { get { return _left; } set { _left = value; } }

		/// <summary>
		/// Derived each time it is read: Left 100 and Width 80 give 180.
		/// </summary>
		public float Right { get { return Left + Width; } }

		public bool Hidden { 
			get { return _hidden; } 
			// Recalc runs only on an actual change, so setting the same value does no work.
			set { if (_hidden != value) { _hidden = value; Cells.Columns.Recalc(); }}
		}
		
		public string ErrorDescription  { get { return _errorDescription; } set { _errorDescription = value; } }

		public virtual void OnContextMenuPopup(GridPanel senderPanel, Position mouseCellPos, ref ContextMenuEx contextMenu) {
			contextMenu.MenuItems.Add(new MenuItemEx("ColInfo: Hide this column", new EventHandler(OnHideColumn)));
			contextMenu.MenuItems.Add(new MenuItemEx("ColInfo: Show all columns", new EventHandler(OnShowAllCols)));
			contextMenu.MenuItems.Add(new MenuItemEx("RowInfo: Remove column", new EventHandler(OnRemoveColumn)));
			// The best-width item is added only if the menu has no item with that ID yet.
			if (!contextMenu.MenuItems.Contains("miBestColumnWidth")) {
				MenuItemEx mi = new MenuItemEx("ColInfo: Best Column width", new EventHandler(OnCMBestColWidth));
				mi.ID = "miBestColumnWidth";
				contextMenu.MenuItems.Add(mi);
			}
		}

		/// <summary>
		/// Measures the cell in this column for each visible row and sets Width to the widest
		/// estimate through the setter, so clamping and Recalc still apply. If no rows are visible,
		/// the width becomes 0.
		/// </summary>
		public virtual void SetBestColumnWidth() {
			float bestColWidth = 0;
			int col = Cells.Columns.IndexOf(this);
			Graphics gfx = Cells.GridControl.CreateGraphics();
			for (int row = 0; row < Cells.Rows.Count; row++) {
				if (!Cells.Rows[row].Hidden) {
					ICell cell = Cells[row, col];
					bestColWidth = Math.Max(bestColWidth, cell.CellDraw.EstimateSize(gfx).Width);
				}
			}
			this.Width = bestColWidth;
		}
		#endregion

		public virtual int Index {
			get { return _index; }
			set { _index = value;}
		}
		
		public virtual int SortingPriority {
			get {return _sortingPriority;}
			set {_sortingPriority = value;}
		}
  		
		public virtual SortingFlags SortingFlags {
			get { return _sortingFlags; } 
			set { _sortingFlags = value; }}
  		
		public virtual bool Sortable {
			get {return _sortable;}
			set {_sortable = value;}
		}
		
		public virtual bool Sizable {
			get {return _sizable;}
			set {_sizable = value;}
		}

		protected void OnHideColumn(object sender, EventArgs e) {
			this.Hidden = true;
		}

		protected void OnShowAllCols(object sender, EventArgs e) {
			for (int i = 0; i < Cells.Columns.Count; i++)
				Cells.Columns[i].Hidden = false;
		}

		protected void OnCMBestColWidth(object sender, EventArgs e) {
			// Hidden columns are not resized.
			if (!Hidden)
				SetBestColumnWidth();
		}

		protected void OnRemoveColumn(object sender, EventArgs e) {
			// Removes by the stored Index rather than by looking the column up, so this depends on
			// Index matching the column's place.
			Cells.Columns.RemoveAt(this.Index, 1);
		}
    }
}
