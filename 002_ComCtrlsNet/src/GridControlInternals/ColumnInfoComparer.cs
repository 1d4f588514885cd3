namespace ComCtrlsNet.GridControlInternals
{
	using System;
	using System.Collections;

	/// <summary>
	/// Compares columns by the cells they hold in the given rows, row after row, in natural text
	/// order; the first row that differs decides.
	/// </summary>
	public class ColumnInfoComparer : IComparer
	{
		protected CellsCollection _cells;
		protected int[] _rowIndexes;
		protected bool[] _ascending;

		public ColumnInfoComparer(CellsCollection cells, int[] rows, bool[] ascending)
		{
			_cells = cells;
			_rowIndexes = rows;
			_ascending = ascending;
		}

		public int Compare(object x, object y)
		{
			if (x == y)
				return 0;
			IColumnInfo ci1 = x as IColumnInfo;
			IColumnInfo ci2 = y as IColumnInfo;
			if (ci1 == null || ci2 == null)
				return 0;

			int compareResult = 0;
			for (int r = 0; r < _rowIndexes.Length; r++)
			{
				ICell cell1 = _cells[_rowIndexes[r], ci1.Index];
				ICell cell2 = _cells[_rowIndexes[r], ci2.Index];
				if (cell1 is IComparable)
					compareResult = ((IComparable)cell1).CompareTo(cell2);
				else
					compareResult = StringComparerEx.CompareText(cell1.Text, cell2.Text, true, false);
				if (!_ascending[r])
					compareResult = -compareResult;
				if (compareResult != 0)
					break;
			}
			return compareResult;
		}
	}
}
