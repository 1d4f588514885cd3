/*
 * Holds layout and metadata for one grid row: height, top, hidden flag, index, a default cell,
 * error text, a tag and sort and size flags. The row is linked to a CellsCollection. Changes to
 * height or visibility ask that collection's rows to Recalc, so the layout of the rows stays
 * consistent. Height reads as 0 while the row is hidden. The row also adds its own commands to the
 * grid's context menu: hide, sort, remove and best height. These act through the same
 * CellsCollection.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ComCtrlsNet.GridControlInternals
{
  using ComCtrlsNet;

  #region RowInfoTemplate
  public class RowInfoBase : IRowInfo
  {

    protected CellsCollection _cells;

    protected string _id;

    /// <summary>
    /// Height used when no height is passed to a constructor.
    /// </summary>
    protected float _height = 20;

    protected float _top;

    protected bool _hidden;

    protected int _index;

    protected ICell _defaultCell;

    protected string _errorDescription;

    protected object _tag;

    /// <summary>
    /// Rows are sortable by default but not sizable.
    /// </summary>
    protected bool _sortable = true;

    protected bool _sizable;

    public RowInfoBase()
    {
    }

    public RowInfoBase(float height)
      : this()
    {
      _height = height;
    }

    public RowInfoBase(float height, string id)
      : this(height)
    {
      _id = id;
    }

    /// <summary>
    /// The default cell is cloned, but the cells collection and tag are the same references as the
    /// template's; the ID is copied too, so the clone shares it.
    /// </summary>
    public RowInfoBase(RowInfoBase template)
    {
      _height = template._height;
      _top = template._top;

      if (template._defaultCell != null)
        _defaultCell = template._defaultCell.Clone();

      _index = template._index;
      _cells = template._cells;

      _id = template._id;
      _hidden = template._hidden;
      _errorDescription = template._errorDescription;
      _tag = template._tag;
      _sortable = template._sortable;
      _sizable = template._sizable;
    }

    public virtual IRowInfo Clone()
    {
      return new RowInfoBase(this);
    }

    /// <summary>
    /// Null or empty IDs are replaced by a new GUID on first read and kept afterwards.
    /// </summary>
    public string ID
    {
      get
      {
        if (string.IsNullOrEmpty(_id))
        {
          _id = System.Guid.NewGuid().ToString();
        }
        return _id;

      }
      set
      {
        _id = value;
      }
    }

    public float Height
    {
      get
      {
        // The stored height is kept while hidden, so unhiding restores it.
        if (!this.Hidden)
          return _height;
        else
          return 0;
      }
      set
      {
        // Negative values clamp to 0, e.g. -5 becomes 0.
        _height = Math.Max(value, 0);
        if (this.Cells != null)
          this.Cells.Rows.Recalc();
      }
    }

    public ICell DefaultCell
    {
      get
      {
        return _defaultCell;
      }
      set
      {
        _defaultCell = value;
      }
    }

    public object Tag
    {
      get
      {
        return _tag;
      }
      set
      {
        _tag = value;
      }
    }

    public CellsCollection Cells
    {
      get
      {
        return _cells;
      }
      set
      {
        _cells = value;
      }
    }

    public float Top
    {
      get
      {
        return _top;
      }
      set
      {
        _top = value;
      }
    }

    public float Bottom
    {
      get
      {
        // Because Height is 0 when hidden, a hidden row's Bottom equals its Top.
        return Top + Height;
      }
    }

    public bool Hidden
    {
      get
      {
        return _hidden;
      }
      set
      {
        // Recalc runs only when the flag actually changes.
        if (_hidden != value)
        {
          _hidden = value;
          if (this.Cells != null)
            this.Cells.Rows.Recalc();
        }
      }
    }

    public string ErrorDescription
    {
      get
      {
        return _errorDescription;
      }
      set
      {
        _errorDescription = value;
      }
    }

    /// <summary>
    /// Finds this row's index in Rows and takes the largest estimated cell height over the visible
    /// columns, measured with a Graphics from the grid. Setting Height triggers Recalc. With every
    /// column hidden, the result is 0. Requires Cells to be set.
    /// </summary>
    public virtual void SetBestRowHeight()
    {
      float bestHeight = 0;
      int rowIndex = Cells.Rows.IndexOf(this);
      Graphics g = this.Cells.GridControl.CreateGraphics();
      for (int j = 0; j < this.Cells.Columns.Count; j++)
      {
        if (!this.Cells.Columns[j].Hidden)
        {
          ICell cell = this.Cells[rowIndex, j];

          bestHeight = Math.Max(bestHeight, cell.CellDraw.EstimateSize(g).Height);
        }
      }
      this.Height = bestHeight;
    }

    #region IRowInfo Members

    public virtual int Index
    {
      get
      {
        return _index;
      }
      set
      {
        _index = value;
      }
    }

    public virtual bool Sortable
    {
      get
      {
        return _sortable;
      }
      set
      {
        _sortable = value;
      }
    }

    public virtual bool Sizable
    {
      get
      {
        return _sizable;
      }
      set
      {
        _sizable = value;
      }
    }

    #endregion

    #region Context menu

    public virtual void OnContextMenuPopup(GridPanel senderPanel, Position mouseCellPos, ref ContextMenuEx contextMenu)
    {
      contextMenu.MenuItems.Add(new ComCtrlsNet.MenuItemEx("RowInfo: Hide this row", new EventHandler(this.OnHideRow)));
      contextMenu.MenuItems.Add(new ComCtrlsNet.MenuItemEx("RowInfo: Sort rows", new EventHandler(this.OnSortRows)));
      contextMenu.MenuItems.Add(new ComCtrlsNet.MenuItemEx("RowInfo: Remove row", new EventHandler(this.OnRemoveRow)));
      // The three items above are added on every call. The best-height item is added only when no
      // item with ID "miBestRowHeight" exists, so only one copy appears.
      if (!contextMenu.MenuItems.Contains("miBestRowHeight"))
      {
        MenuItemEx mi = new MenuItemEx("RowInfo: Best Row Height", new EventHandler(this.OnCMBestRowHeight));
        mi.ID = "miBestRowHeight";
        contextMenu.MenuItems.Add(mi);
      }
    }

    protected void OnHideRow(object sender, EventArgs e)
    {
      this.Hidden = true;
    }

    protected void OnCMBestRowHeight(object sender, EventArgs e)
    {
      Graphics g = this.Cells.GridControl.CreateGraphics();
      SetBestRowHeight();
    }

    /// <summary>
    /// Sorts the non-fixed rows ascending by the current cell's column. Example: with 10 rows and 2
    /// fixed rows, rows 2 to 9 (8 rows) are sorted.
    /// </summary>
    protected void OnSortRows(object sender, EventArgs e)
    {
      if (this.Cells != null)
      {
        RowInfoCollection rows = this.Cells.Rows;
        int FixedRowIndex = this.Cells.Rows.FixedCount;
        int RowInterval = this.Cells.Rows.Count - this.Cells.Rows.FixedCount;
        int[] cols = new int[] { this.Cells.GridControl.CurrentCellPos.Column };
        bool[] sortAsc = new bool[] { true };

        rows.Sort(FixedRowIndex, RowInterval, cols, sortAsc);
      }
    }

    /// <summary>
    /// Removes one row at this row's stored Index, so Index must match its place in Rows.
    /// </summary>
    protected void OnRemoveRow(object sender, EventArgs e)
    {
      this.Cells.Rows.RemoveAt(this.Index, 1);
    }

    #endregion

  }
  #endregion
}
