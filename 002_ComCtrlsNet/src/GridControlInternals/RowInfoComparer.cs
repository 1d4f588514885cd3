/*
 * Orders row-info objects by the cells of several columns, each with its own direction; the first
 * column where the two rows differ decides the result.
 */
namespace ComCtrlsNet.GridControlInternals
{
	using System;
	using System.Collections;

	/// <summary>
	/// Summary description for RowInfoComparer.
	/// </summary>
	public class RowInfoComparer : IComparer
	{
		protected CellsCollection _cells;
		protected int[] _colIndexes;
		/// <summary>
		/// One flag per entry of _colIndexes, read by the same index.
		/// </summary>
		protected bool[] _ascending;

		public RowInfoComparer(CellsCollection cells, int[] columns, bool[] ascending) 
		{
			_cells = cells;
			_colIndexes = columns;
			_ascending = ascending;
		}

		#region IComparer Members
		
		public int Compare(object x, object y) 
		{
			// The same object, or an argument that is not a row info, compares as equal.
			if (x==y) 
			{
				return 0;
			}
			IRowInfo ri1 = x as IRowInfo;
			if (ri1==null)
			{
				return 0;
			}
			IRowInfo ri2 = y as IRowInfo;
			if (ri2==null)
			{
				return 0;
			}

			int i1 = ri1.Index;
			int i2 = ri2.Index;
			int compareResult = 0;

			for (int c = 0; c < _colIndexes.Length; c++) 
			{
				ICell cell1 = _cells[i1, _colIndexes[c]];
				ICell cell2 = _cells[i2, _colIndexes[c]];
				if (cell1 is IComparable) 
				{
					// A comparable cell compares itself with the other cell, and the result is
					// reversed for a descending column.
					compareResult = ((IComparable)cell1).CompareTo(cell2);
					if (!_ascending[c]) 
					{
						compareResult = compareResult * -1;
					}
				} 
				else 
				{
					compareResult = cell1.Text.CompareTo(cell2.Text);
					// A text tie between two hierarchical cells is broken by HierarchyLevel, and
					// that result is not reversed for descending order.
					if ((compareResult == 0) && (cell1 is ICellHierarchical) && (cell2 is ICellHierarchical)) 
					{
						compareResult = ((ICellHierarchical)cell1).HierarchyLevel.CompareTo(((ICellHierarchical)cell2).HierarchyLevel);
					} 
					else if (!_ascending[c]) 
					{
						compareResult = compareResult * -1;
					}
				}
				// Later columns are used only while all earlier ones are equal.
				if (compareResult != 0) 
				{
					break;
				}
			}
			return compareResult;
		}

		#endregion

	}
}
