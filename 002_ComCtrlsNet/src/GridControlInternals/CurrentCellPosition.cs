using System;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// The current cell of a grid. It only rests on a cell that can be selected; a requested cell
	/// that cannot is replaced by the first selectable cell found in the given directions.
	/// </summary>
	public class CurrentCellPosition
	{
		private GridControl _gridControl;
		private Position _position;

		/// <summary>
		/// Occurs after the current cell has changed.
		/// </summary>
		public event EventHandler AfterPositionChanged;

		public CurrentCellPosition(GridControl gridControl, int row, int column)
		{
			_gridControl = gridControl;
			_position = new Position(row, column);
		}

		public int Row
		{
			get { return _position.Row; }
		}

		public int Column
		{
			get { return _position.Column; }
		}

		public Position GetPosition()
		{
			return _position;
		}

		/// <summary>
		/// Makes pos the current cell, or, when it cannot be selected, the nearest selectable cell
		/// in the first of the orientations that has one; with none, the current cell stays. Empty
		/// clears the current cell. Returns the current cell afterwards.
		/// </summary>
		public Position SetPosition(Position pos, params Orientations[] orientations)
		{
			if (pos == Position.Empty)
			{
				Change(Position.Empty);
				return _position;
			}
			CellsCollection cells = _gridControl.Cells;
			if (cells.CanSelect(pos))
			{
				Change(pos);
				return _position;
			}
			if (orientations != null)
			{
				foreach (Orientations o in orientations)
				{
					Position found = Find(cells, pos, o);
					if (found != Position.Empty)
					{
						Change(found);
						return _position;
					}
				}
			}
			return _position;
		}

		/// <summary>
		/// Moves the current cell by the given rows and columns, over cells that cannot be
		/// selected; at the edge of the grid it stays.
		/// </summary>
		public Position Transpose(int rows, int columns)
		{
			if (_position == Position.Empty)
				return SetPosition(new Position(0, 0), Orientations.Down, Orientations.Right);
			Position target = _position;
			target.Transpose(rows, columns);
			Orientations o = rows < 0 ? Orientations.Up : rows > 0 ? Orientations.Down :
				columns < 0 ? Orientations.Left : columns > 0 ? Orientations.Right : Orientations.None;
			return SetPosition(target, o);
		}

		/// <summary>
		/// Checks the current cell against the grid after a change of rows or columns: a cell that
		/// is no longer selectable gives way to the nearest selectable one, or to none.
		/// </summary>
		public void Refresh()
		{
			if (_position == Position.Empty)
				return;
			CellsCollection cells = _gridControl.Cells;
			if (cells.CanSelect(_position))
			{
				cells[_position].IsCurrent = true;
				return;
			}
			Position pos = _position;
			if (pos.Row >= cells.Rows.Count) pos.Row = cells.Rows.Count - 1;
			if (pos.Column >= cells.Columns.Count) pos.Column = cells.Columns.Count - 1;
			Position set = SetPosition(pos, Orientations.Down, Orientations.Up, Orientations.Right, Orientations.Left);
			if (!cells.CanSelect(set))
				Change(Position.Empty);
		}

		private static Position Find(CellsCollection cells, Position pos, Orientations o)
		{
			int dr = o == Orientations.Up ? -1 : o == Orientations.Down ? 1 : 0;
			int dc = o == Orientations.Left ? -1 : o == Orientations.Right ? 1 : 0;
			if (dr == 0 && dc == 0)
				return Position.Empty;
			Position p = pos;
			p.Transpose(dr, dc);
			while (p.Row >= 0 && p.Column >= 0 && p.Row < cells.Rows.Count && p.Column < cells.Columns.Count)
			{
				if (cells.CanSelect(p))
					return p;
				p.Transpose(dr, dc);
			}
			return Position.Empty;
		}

		private void Change(Position pos)
		{
			if (pos == _position)
				return;
			CellsCollection cells = _gridControl.Cells;
			if (cells.IsValidPosition(_position))
				cells[_position].IsCurrent = false;
			_position = pos;
			if (cells.IsValidPosition(_position))
				cells[_position].IsCurrent = true;
			AfterPositionChanged?.Invoke(this, EventArgs.Empty);
		}
	}
}
