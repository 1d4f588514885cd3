using System;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// Row and column of a grid cell. Empty (-1, -1) means no cell.
	/// </summary>
	public struct Position
	{
		private int _row;
		private int _column;

		/// <summary>
		/// The position of no cell.
		/// </summary>
		public static readonly Position Empty = new Position(-1, -1);

		/// <summary>
		/// Initializes a new position.
		/// </summary>
		/// <param name="row">Row index.</param>
		/// <param name="column">Column index.</param>
		public Position(int row, int column)
		{
			_row = row;
			_column = column;
		}

		/// <summary>
		/// Gets or sets the row index.
		/// </summary>
		public int Row
		{
			get { return _row; }
			set { _row = value; }
		}

		/// <summary>
		/// Gets or sets the column index.
		/// </summary>
		public int Column
		{
			get { return _column; }
			set { _column = value; }
		}

		/// <summary>
		/// True when both indexes are not negative.
		/// </summary>
		public bool IsValid()
		{
			return _row >= 0 && _column >= 0;
		}

		/// <summary>
		/// Moves the position by the given numbers of rows and columns and returns the result.
		/// </summary>
		public Position Transpose(int rows, int columns)
		{
			_row += rows;
			_column += columns;
			return this;
		}

		public static bool operator ==(Position a, Position b)
		{
			return a._row == b._row && a._column == b._column;
		}

		public static bool operator !=(Position a, Position b)
		{
			return !(a == b);
		}

		public override bool Equals(object obj)
		{
			return obj is Position && this == (Position)obj;
		}

		public override int GetHashCode()
		{
			return (_row << 16) ^ _column;
		}

		public override string ToString()
		{
			return "[" + _row + "," + _column + "]";
		}
	}
}
