using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// The cells of a grid, row by row, with the row and column infos that give their geometry in
	/// document coordinates. Each cell held here knows this collection and its own position.
	/// </summary>
	public class CellsCollection
	{
		private GridControl _gridControl;
		private RowInfoCollection _rows;
		private ColInfoCollection _columns;
		private List<List<ICell>> _cells = new List<List<ICell>>();
		private Size _documentSize = Size.Empty;
		private Size _fixedAreaSize = Size.Empty;

		/// <summary>
		/// Occurs when the size of the whole document changes.
		/// </summary>
		public event EventHandler DocumentSizeChanged;

		/// <summary>
		/// Occurs when the size of the fixed rows and columns changes.
		/// </summary>
		public event EventHandler FixedAreaSizeChanged;

		public CellsCollection(GridControl gridControl)
		{
			_gridControl = gridControl;
			_rows = new RowInfoCollection(this);
			_columns = new ColInfoCollection(this);
		}

		#region Properties

		public GridControl GridControl
		{
			get { return _gridControl; }
		}

		public RowInfoCollection Rows
		{
			get { return _rows; }
		}

		public ColInfoCollection Columns
		{
			get { return _columns; }
		}

		/// <summary>
		/// Gets or sets the cell at the given row and column; a cell set here leaves its old
		/// collection and takes its new position.
		/// </summary>
		public ICell this[int row, int column]
		{
			get
			{
				ICell cell = _cells[row][column];
				Position pos = new Position(row, column);
				if (cell.Position != pos)
					cell.Position = pos;
				return cell;
			}
			set
			{
				ICell old = _cells[row][column];
				if (old != null && old != value)
					old.Cells = null;
				if (value == null)
					value = CreateCell(row, column);
				value.Cells = this;
				value.Position = new Position(row, column);
				_cells[row][column] = value;
				value.Invalidate();
			}
		}

		public ICell this[Position pos]
		{
			get { return this[pos.Row, pos.Column]; }
			set { this[pos.Row, pos.Column] = value; }
		}

		/// <summary>
		/// The range of all cells.
		/// </summary>
		public Range FullRange
		{
			get { return new Range(0, 0, _rows.Count - 1, _columns.Count - 1); }
		}

		/// <summary>
		/// The size of all visible rows and columns.
		/// </summary>
		public Size DocumentSize
		{
			get { return _documentSize; }
		}

		/// <summary>
		/// The size of the fixed rows and columns.
		/// </summary>
		public Size FixedAreaSize
		{
			get { return _fixedAreaSize; }
		}

		#endregion

		#region Geometry

		public bool IsValidPosition(Position pos)
		{
			return pos.Row >= 0 && pos.Column >= 0 && pos.Row < _rows.Count && pos.Column < _columns.Count
				&& pos.Row < _cells.Count && pos.Column < _cells[pos.Row].Count;
		}

		/// <summary>
		/// True when the cell at pos exists, lies in a visible row and column and may be selected.
		/// </summary>
		public bool CanSelect(Position pos)
		{
			return IsValidPosition(pos) && !_rows[pos.Row].Hidden && !_columns[pos.Column].Hidden && this[pos].CanSelect;
		}

		/// <summary>
		/// The rectangle of a cell in document coordinates.
		/// </summary>
		public RectangleF CellRectangle(Position pos)
		{
			if (!IsValidPosition(pos))
				return RectangleF.Empty;
			return new RectangleF(_columns[pos.Column].Left, _rows[pos.Row].Top, _columns[pos.Column].Width, _rows[pos.Row].Height);
		}

		/// <summary>
		/// The rectangle of a range of cells in document coordinates.
		/// </summary>
		public RectangleF RangeRectangle(Range range)
		{
			Range r = Range.Normalize(range);
			RectangleF topLeft = CellRectangle(r.StartPosition);
			RectangleF bottomRight = CellRectangle(r.EndPosition);
			if (topLeft.IsEmpty || bottomRight.IsEmpty)
				return RectangleF.Empty;
			return RectangleF.FromLTRB(topLeft.Left, topLeft.Top, bottomRight.Right, bottomRight.Bottom);
		}

		/// <summary>
		/// The cell under a document point; each index is -1 where the point is outside all rows
		/// or columns.
		/// </summary>
		public Position PositionByPoint(PointF p)
		{
			int row = -1, column = -1;
			for (int i = 0; i < _rows.Count; i++)
			{
				IRowInfo r = _rows[i];
				if (!r.Hidden && p.Y >= r.Top && p.Y < r.Bottom) { row = i; break; }
			}
			for (int i = 0; i < _columns.Count; i++)
			{
				IColumnInfo c = _columns[i];
				if (!c.Hidden && p.X >= c.Left && p.X < c.Right) { column = i; break; }
			}
			return new Position(row, column);
		}

		public Position PositionByPoint(Point p)
		{
			return PositionByPoint((PointF)p);
		}

		/// <summary>
		/// The range of cells that meet a document rectangle (or lie wholly inside it, when
		/// entirely); not valid when there are none.
		/// </summary>
		public Range GetCellsInRect(Rectangle rect, bool entirely)
		{
			int top = -1, bottom = -1, left = -1, right = -1;
			for (int i = 0; i < _rows.Count; i++)
			{
				IRowInfo r = _rows[i];
				if (r.Hidden) continue;
				bool inside = entirely ? (r.Top >= rect.Top && r.Bottom <= rect.Bottom) : (r.Bottom > rect.Top && r.Top < rect.Bottom);
				if (inside) { if (top < 0) top = i; bottom = i; }
			}
			for (int i = 0; i < _columns.Count; i++)
			{
				IColumnInfo c = _columns[i];
				if (c.Hidden) continue;
				bool inside = entirely ? (c.Left >= rect.Left && c.Right <= rect.Right) : (c.Right > rect.Left && c.Left < rect.Right);
				if (inside) { if (left < 0) left = i; right = i; }
			}
			if (top < 0 || left < 0)
				return new Range(Position.Empty, Position.Empty);
			return new Range(top, left, bottom, right);
		}

		/// <summary>
		/// Works the document and fixed area sizes out again and tells the grid when they change.
		/// </summary>
		public void RefreshDocumentSize()
		{
			Size size = new Size((int)Math.Ceiling(_columns.Width), (int)Math.Ceiling(_rows.Height));
			if (size != _documentSize)
			{
				_documentSize = size;
				DocumentSizeChanged?.Invoke(this, EventArgs.Empty);
			}
			Size fixedSize = CalcFixedAreaSize();
			if (fixedSize != _fixedAreaSize)
			{
				_fixedAreaSize = fixedSize;
				FixedAreaSizeChanged?.Invoke(this, EventArgs.Empty);
			}
		}

		/// <summary>
		/// Called when the count of fixed rows or columns changes.
		/// </summary>
		public void OnFixedAreaSizeChange()
		{
			_fixedAreaSize = CalcFixedAreaSize();
			FixedAreaSizeChanged?.Invoke(this, EventArgs.Empty);
		}

		private Size CalcFixedAreaSize()
		{
			float width = 0, height = 0;
			for (int i = 0; i < _columns.FixedCount && i < _columns.Count; i++)
				if (!_columns[i].Hidden) width = _columns[i].Right;
			for (int i = 0; i < _rows.FixedCount && i < _rows.Count; i++)
				if (!_rows[i].Hidden) height = _rows[i].Bottom;
			return new Size((int)Math.Ceiling(width), (int)Math.Ceiling(height));
		}

		#endregion

		#region Cells

		/// <summary>
		/// Resets what each cell keeps worked out and repaints the grid.
		/// </summary>
		public void InvalidateCells(bool force)
		{
			foreach (List<ICell> row in _cells)
				foreach (ICell cell in row)
					cell.Invalidate();
			if (force || !_gridControl.IsUpdated)
				_gridControl.Invalidate(true);
		}

		/// <summary>
		/// Empties every cell of the range that is not read-only.
		/// </summary>
		public void ClearCells(Range range)
		{
			Range r = Range.Normalize(range);
			for (int row = r.Top; row <= r.Bottom; row++)
				for (int col = r.Left; col <= r.Right; col++)
					if (IsValidPosition(new Position(row, col)))
						this[row, col].Clear();
		}

		/// <summary>
		/// Selects whole rows from startRow to endRow as the selection at the given index.
		/// </summary>
		public void SelectRows(int startRow, int endRow, int selectionIndex)
		{
			_gridControl.Selections.SelectRange(new Range(startRow, 0, endRow, _columns.Count - 1), selectionIndex);
		}

		/// <summary>
		/// Selects whole columns from startColumn to endColumn as the selection at the given index.
		/// </summary>
		public void SelectColumns(int startColumn, int endColumn, int selectionIndex)
		{
			_gridControl.Selections.SelectRange(new Range(0, startColumn, _rows.Count - 1, endColumn), selectionIndex);
		}

		/// <summary>
		/// Pastes tab-separated text (rows on lines, quotes around a cell dropped) into the cells
		/// from pos on; read-only cells and cells past the grid are left.
		/// </summary>
		public void PasteData(Position pos, IDataObject data)
		{
			if (data == null || !data.GetDataPresent(typeof(string)))
				return;
			string text = (string)data.GetData(typeof(string));
			string[] lines = text.Replace("\r\n", "\n").Split('\n');
			_gridControl.BeginUpdate();
			for (int i = 0; i < lines.Length; i++)
			{
				if (i == lines.Length - 1 && lines[i].Length == 0)
					break;
				string[] values = lines[i].Split('\t');
				for (int j = 0; j < values.Length; j++)
				{
					Position p = new Position(pos.Row + i, pos.Column + j);
					if (!IsValidPosition(p) || this[p].ReadOnly)
						continue;
					string v = values[j];
					if (v.Length >= 2 && v[0] == '"' && v[v.Length - 1] == '"')
						v = v.Substring(1, v.Length - 2);
					this[p].Text = v;
				}
			}
			_gridControl.EndUpdate(true);
		}

		private ICell CreateCell(int row, int column)
		{
			ICell template = null;
			if (column < _columns.Count && _columns[column].DefaultCell != null)
				template = _columns[column].DefaultCell;
			else if (row < _rows.Count && _rows[row].DefaultCell != null)
				template = _rows[row].DefaultCell;
			ICell cell = template != null ? template.Clone() : new CellBase();
			cell.Cells = this;
			cell.Position = new Position(row, column);
			return cell;
		}

		#endregion

		#region Internal changes of the cell table, made by the row and column collections

		/// <summary>
		/// Opens count rows of new cells at index (at the end when index is past it).
		/// </summary>
		public void _internalInsertRowsAt(int index, int count)
		{
			index = Math.Min(index, _cells.Count);
			for (int i = 0; i < count; i++)
			{
				List<ICell> row = new List<ICell>();
				_cells.Insert(index + i, row);
				for (int c = 0; c < _columns.Count; c++)
					row.Add(CreateCell(index + i, c));
			}
		}

		/// <summary>
		/// Opens count columns of new cells at index (at the end when index is past it).
		/// </summary>
		public void _internalInsertColumnsAt(int index, int count)
		{
			for (int r = 0; r < _cells.Count; r++)
			{
				List<ICell> row = _cells[r];
				int at = Math.Min(index, row.Count);
				for (int i = 0; i < count; i++)
					row.Insert(at + i, CreateCell(r, at + i));
			}
		}

		public void _internalRemoveRowsAt(int index, int count)
		{
			for (int i = index; i < index + count && i < _cells.Count; i++)
				foreach (ICell cell in _cells[i])
					cell.Cells = null;
			_cells.RemoveRange(index, Math.Min(count, _cells.Count - index));
		}

		public void _internalRemoveColumnsAt(int index, int count)
		{
			foreach (List<ICell> row in _cells)
			{
				int n = Math.Min(count, row.Count - index);
				if (n <= 0) continue;
				for (int i = index; i < index + n; i++)
					row[i].Cells = null;
				row.RemoveRange(index, n);
			}
		}

		public void _internalSwapRows(int index1, int index2)
		{
			List<ICell> tmp = _cells[index1];
			_cells[index1] = _cells[index2];
			_cells[index2] = tmp;
		}

		public void _internalSwapColumns(int index1, int index2)
		{
			foreach (List<ICell> row in _cells)
			{
				ICell tmp = row[index1];
				row[index1] = row[index2];
				row[index2] = tmp;
			}
		}

		#endregion
	}
}
