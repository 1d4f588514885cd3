/*
 * Models one row of a tree shown inside the grid: the row's depth is its HierarchyLevel, and its
 * parent, children and siblings are found by scanning neighbouring rows of the same column. A row
 * is a descendant of the nearest row above it that has a lower level. Expand, ExpandAll and
 * Collapse show or hide the following rows by changing each row's Hidden flag, inside the grid's
 * BeginUpdate/EndUpdate. HasSubitems, IsNextSibling and AncestorCell each compute their answer
 * once and cache it behind an "initialized" flag.
 */
using System.Windows;
using System.Windows.Forms;


namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// Indicates cell which shows an item of a hierarchy (tree).
	/// </summary>
	public class CellHierarchical : CellBase, ICellHierarchical
	{
		protected int _hierarchyLevel;
		protected bool _hasSubitems;
		/// <summary>
		/// These flags guard the cached HasSubitems and IsNextSibling values; Invalidate clears
		/// them so the next read rescans the rows.
		/// </summary>
		protected bool _hasSubitemsInitialized;
		protected bool _isNextSiblingInitialized;
		protected bool _isNextSibling;
		protected ICellHierarchical _ancestorCell;
		protected bool _ancestorCellInitialized;
		/// <summary>
		/// New cells start expanded, so every row of a freshly built tree starts out visible.
		/// </summary>
		protected bool _expanded = true;

		#region Constructors

		/// <summary>
		/// Initializes a new instance of CellHierarchical class.
		/// </summary>
		public CellHierarchical()
		{
		}


		/// <summary>
		/// Initializes a new instance of CellHierarchical class with given values.
		/// </summary>
		/// <param name="value">An object which represents value of the cell.</param>
		/// <param name="hierarchyLevel">Hierarchy level of the cell.</param>
		public CellHierarchical(object value, int hierarchyLevel) : base(value)
		{
			_hierarchyLevel = hierarchyLevel;
			_readOnly = true;
			_expanded = true;
		}

		/// <summary>
		/// Initializes a new instance of CellHierarchical class.
		/// </summary>
		/// <param name="template">The instance of CellHierarchical class used as a template.</param>
		public CellHierarchical(CellHierarchical template) : base(template)
		{
			// Only the level and the expansion state are copied; the cached neighbour results
			// start uninitialized, so a clone recomputes them from its own position.
			_hierarchyLevel = template._hierarchyLevel;
			_expanded = template._expanded;
		}

		#endregion


		#region Overriden methods
		public override string ToString()
		{
			return $"{GetType().Name}: '{_value}'";
		}

		/// <summary>
		/// Creates copy of cell.
		/// </summary>
		/// <returns>Clone of the object.</returns>
		public override ICell Clone()
		{
			return new CellHierarchical(this);
		}

		#endregion


		#region ICell members
		#region Properties

		public override ICellDraw CellDraw
		{
			get
			{
				// The drawer is created on first access and reused after that; CellBehavior below
				// follows the same pattern.
				if (_cellDraw == null)
					_cellDraw = new CellHierarchicalDraw(this);
				return _cellDraw;
			}
		}

		public override ICellBehavior CellBehavior
		{
			get
			{
				if (_cellBehavior == null)
					_cellBehavior = new CellHierarchicalBehavior(this);
				return _cellBehavior;
			}
		}

		/// <summary>
		/// Gets or sets tool tip for the cell.
		/// </summary>
		public override string ToolTip
		{
			get { return Text; }
			set { _toolTip = value; }
		}

		/// <summary>
		/// Gets or sets the cell cursor.
		/// </summary>
		public override Cursor Cursor
		{
			get { return _cursor; }
			set { _cursor = value; }
		}

		#endregion
		#endregion


		#region ICellHierarchical

		#region Properies

		/// <summary>
		/// Gets or sets row hierarchy level of the cell.
		/// </summary>
		public int HierarchyLevel
		{
			get { return _hierarchyLevel; }
			set { _hierarchyLevel = value; }
		}

		public bool Expanded
		{
			get { return _expanded; }
			set { _expanded = value; }
		}

		#endregion
		#region Methods

		public override void Invalidate()
		{
			// The ancestor cache is not reset here; it keeps its value until it is assigned
			// through the AncestorCell setter.
			_hasSubitemsInitialized = false;
			_isNextSiblingInitialized = false;
			base.Invalidate();
		}

		public virtual void Expand()
		{
			// Expand does nothing when the cell is not attached to a grid or is already expanded.
			// The update bracket makes all the visibility changes redraw once.
			if (Cells != null && !Expanded)
			{
				Cells.GridControl.BeginUpdate();
				Position pos = Position;
				_expanded = true;
				ShowSubitems(pos);
				Cells.GridControl.EndUpdate(true);
			}
		}

		public virtual void ExpandAll()
		{
			if (Cells != null)
			{
				Cells.GridControl.BeginUpdate();
				Position pos = Position;
				_expanded = true;
				ShowAllSubitems(pos);
				Cells.GridControl.EndUpdate(true);
			}
		}

		private void ShowSubitems(Position pos)
		{
			if (Cells != null)
			{
				ICellHierarchical itemToExpand = 
					Cells[pos] as ICellHierarchical;
				if (itemToExpand != null)
				{	
					pos.Transpose(1,0);
					// The scan runs down the rows until it leaves the subtree, which happens at a
					// shallower row, the end of the grid or a non-hierarchical cell. Only direct
					// children (level + 1) are unhidden. A child's own subtree is revealed only if
					// that child is itself expanded, so collapsed branches stay hidden. Example:
					// levels 0,1,2,1 with the level-1 row collapsed: rows 1 and 3 show and row 2
					// stays hidden.
					while (Cells.IsValidPosition(pos) && 
						(Cells[pos] is ICellHierarchical) && 
						(((ICellHierarchical)Cells[pos]).HierarchyLevel > itemToExpand.HierarchyLevel))
					{
						ICellHierarchical item = Cells[pos] as ICellHierarchical;
						if (item.HierarchyLevel == itemToExpand.HierarchyLevel + 1)
						{
							Cells.Rows[pos.Row].Hidden = false;
							if (item.Expanded)
								ShowSubitems(pos);
						}
						pos.Transpose(1,0);
					}
				}
			}
		}

		private void ShowAllSubitems(Position pos)
		{
			if (Cells != null)
			{
				ICellHierarchical itemToExpand = 
					Cells[pos] as ICellHierarchical;
				if (itemToExpand != null)
				{	
					pos.Transpose(1,0);
					while (Cells.IsValidPosition(pos) && 
						(Cells[pos] is ICellHierarchical) && 
						(((ICellHierarchical)Cells[pos]).HierarchyLevel > itemToExpand.HierarchyLevel))
					{
						ICellHierarchical item = Cells[pos] as ICellHierarchical;
						if (item.HierarchyLevel == itemToExpand.HierarchyLevel + 1)
						{
							Cells.Rows[pos.Row].Hidden = false;
							// Unlike ShowSubitems, a collapsed child is not skipped; ExpandAll is
							// called on it, which marks it expanded and opens its whole subtree
							// with its own update bracket.
							if (item.Expanded)
								ShowAllSubitems(pos);
							else
								item.ExpandAll();
						}
						pos.Transpose(1,0);
					}
				}
			}
		}

		public virtual void Collapse()
		{
			if (Cells != null && Expanded)
			{
				Cells.GridControl.BeginUpdate();
				Position pos = Position;
				pos.Transpose(1,0);
				// Collapse hides every deeper row, not only the direct children. It leaves the
				// descendants' Expanded flags unchanged, so a later Expand restores the nested
				// layout that was open before.
				while (Cells.IsValidPosition(pos) && 
					(Cells[pos] is ICellHierarchical) && 
					(((ICellHierarchical)Cells[pos]).HierarchyLevel 
					> HierarchyLevel))
				{
					Cells.Rows[pos.Row].Hidden = true;
					pos.Transpose(1,0);
				}
				_expanded = false;
				Cells.GridControl.EndUpdate(true);
			}
		}

		/// <summary>
		/// Returns true if cell has subItems.
		/// </summary>
		public virtual bool HasSubitems
		{
			get
			{
				if (!_hasSubitemsInitialized && Cells != null)
				{
					_hasSubitems = false;
					Position pos = Position;
					pos.Transpose(1,0);
					// Only the row directly below is examined. Any deeper hierarchical row there
					// means the cell has children, whether they are hidden or not.
					if (Cells.IsValidPosition(pos) && 
						(Cells[pos] is ICellHierarchical) && 
						(((ICellHierarchical)Cells[pos]).HierarchyLevel > HierarchyLevel))
						_hasSubitems = true;
					_hasSubitemsInitialized = true;
				}
				return _hasSubitems;
			}
		}

		public virtual bool IsNextSibling
		{
			get
			{
				if (!_isNextSiblingInitialized && Cells != null)
				{
					_isNextSibling = false;
					Position pos = Position;
					pos.Transpose(1,0);
					// The scan skips deeper rows and stops at the first shallower row. The result
					// is true only if a visible row of the same level is found first. Example:
					// levels 1,2,2,1 gives true for row 0; levels 1,2,0,1 gives false.
					while (Cells.IsValidPosition(pos) && 
						(Cells[pos] is ICellHierarchical) && 
						(((ICellHierarchical)Cells[pos]).HierarchyLevel >= HierarchyLevel))
					{
						if ((((ICellHierarchical)Cells[pos]).HierarchyLevel == HierarchyLevel) && !Cells.Rows[pos.Row].Hidden)
						{
							_isNextSibling = true;
							break;
						}
						pos.Transpose(1,0);
					}
					_isNextSiblingInitialized = true;
				}
				return _isNextSibling;
			}
		}

		public virtual ICellHierarchical AncestorCell
		{
			get 
			{
				if (!_ancestorCellInitialized && Cells != null)
				{
					_ancestorCell = null; 
					Position pos = Position;
					pos.Transpose(-1,0);
					// The scan walks upward past rows at the same or a deeper level, so it stops
					// on the nearest shallower row, which is the parent. Reaching the top, or a
					// cell that is not hierarchical, leaves the result null.
					while (Cells.IsValidPosition(pos) && 
						(Cells[pos] is ICellHierarchical) && 
						(((ICellHierarchical)Cells[pos]).HierarchyLevel >= HierarchyLevel))
						pos.Transpose(-1,0);
					if ((Cells.IsValidPosition(pos)) && (Cells[pos] is ICellHierarchical))
						_ancestorCell = (ICellHierarchical)Cells[pos];
					_ancestorCellInitialized = true;
				}
				return _ancestorCell; 
			}
			set 
			{
				_ancestorCell = value; 
				_ancestorCellInitialized = true;
			}
		}
		#endregion
		#endregion
	}
}
