using System;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// A rectangular range of cells between a start and an end position. The start may lie below
	/// or right of the end (a selection dragged up or left); Top, Bottom, Left and Right always
	/// give the bounds.
	/// </summary>
	public class Range
	{
		private Position _startPosition;
		private Position _endPosition;

		/// <summary>
		/// Initializes a range between two positions.
		/// </summary>
		public Range(Position start, Position end)
		{
			_startPosition = start;
			_endPosition = end;
		}

		/// <summary>
		/// Initializes a range from its start row and column to its end row and column.
		/// </summary>
		public Range(int startRow, int startColumn, int endRow, int endColumn)
			: this(new Position(startRow, startColumn), new Position(endRow, endColumn))
		{
		}

		public Position StartPosition
		{
			get { return _startPosition; }
			set { _startPosition = value; }
		}

		public Position EndPosition
		{
			get { return _endPosition; }
			set { _endPosition = value; }
		}

		public int Top { get { return Math.Min(_startPosition.Row, _endPosition.Row); } }
		public int Bottom { get { return Math.Max(_startPosition.Row, _endPosition.Row); } }
		public int Left { get { return Math.Min(_startPosition.Column, _endPosition.Column); } }
		public int Right { get { return Math.Max(_startPosition.Column, _endPosition.Column); } }

		/// <summary>
		/// Gets or sets the number of columns; setting it moves the right edge.
		/// </summary>
		public int Width
		{
			get { return Right - Left + 1; }
			set
			{
				Range n = Normalize(this);
				_startPosition = n._startPosition;
				_endPosition = new Position(n._endPosition.Row, n._startPosition.Column + value - 1);
			}
		}

		/// <summary>
		/// Gets or sets the number of rows; setting it moves the bottom edge.
		/// </summary>
		public int Height
		{
			get { return Bottom - Top + 1; }
			set
			{
				Range n = Normalize(this);
				_startPosition = n._startPosition;
				_endPosition = new Position(n._startPosition.Row + value - 1, n._endPosition.Column);
			}
		}

		/// <summary>
		/// True when both corners are valid positions.
		/// </summary>
		public bool IsValid()
		{
			return _startPosition.IsValid() && _endPosition.IsValid();
		}

		/// <summary>
		/// Returns the same cells as a range from the top-left to the bottom-right corner.
		/// </summary>
		public static Range Normalize(Range r)
		{
			return new Range(r.Top, r.Left, r.Bottom, r.Right);
		}

		public bool Contains(Position p)
		{
			return p.Row >= Top && p.Row <= Bottom && p.Column >= Left && p.Column <= Right;
		}

		public bool Contains(Range r)
		{
			return Contains(new Position(r.Top, r.Left)) && Contains(new Position(r.Bottom, r.Right));
		}

		public bool IntersectsWith(Range r)
		{
			return r.Left <= Right && r.Right >= Left && r.Top <= Bottom && r.Bottom >= Top;
		}

		/// <summary>
		/// Returns the cells that both ranges hold; the range is not valid when they do not meet.
		/// </summary>
		public Range Intersect(Range r)
		{
			if (!IntersectsWith(r))
				return new Range(Position.Empty, Position.Empty);
			return new Range(Math.Max(Top, r.Top), Math.Max(Left, r.Left), Math.Min(Bottom, r.Bottom), Math.Min(Right, r.Right));
		}

		/// <summary>
		/// Returns the position of the range nearest to p (p itself when the range holds it).
		/// </summary>
		public Position GetClosestPositionInRange(Position p)
		{
			return new Position(Math.Min(Math.Max(p.Row, Top), Bottom), Math.Min(Math.Max(p.Column, Left), Right));
		}

		public override bool Equals(object obj)
		{
			Range r = obj as Range;
			return r != null && r._startPosition == _startPosition && r._endPosition == _endPosition;
		}

		public override int GetHashCode()
		{
			return _startPosition.GetHashCode() ^ (_endPosition.GetHashCode() << 1);
		}

		public override string ToString()
		{
			return ToString(true, false);
		}

		/// <summary>
		/// Writes the range as "[r1,c1:r2,c2]", prefixed with "Range" when full, from the top-left
		/// corner when normalized.
		/// </summary>
		public string ToString(bool full, bool normalized)
		{
			Range r = normalized ? Normalize(this) : this;
			return (full ? "Range" : "") + "[" + r._startPosition.Row + "," + r._startPosition.Column + ":" +
				r._endPosition.Row + "," + r._endPosition.Column + "]";
		}
	}
}
