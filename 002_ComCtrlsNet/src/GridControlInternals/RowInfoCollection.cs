using System;
using System.Collections;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// Collection of IRowInfo, the rows of a CellsCollection. Adding, removing, swapping and
	/// sorting rows moves the cells of the rows with them.
	/// </summary>
	public class RowInfoCollection : CollectionWithEvents
	{
		/// <summary>
		/// Collection of all cells.
		/// </summary>
		protected CellsCollection _cells;

		/// <summary>
		/// Count of rows containing fixed cells.
		/// </summary>
		protected int _fixedCount;

		/// <summary>
		/// Initializes a new instance of RowInfoCollection class.
		/// </summary>
		/// <param name="cells">Collection of all cells.</param>
		public RowInfoCollection(CellsCollection cells)
		{
			_cells = cells;
		}

		/// <summary>
		/// Initializes a copy of the template holding the same rows, or clones of them.
		/// </summary>
		public RowInfoCollection(RowInfoCollection template, bool cloneItems) : this(template._cells)
		{
			foreach (IRowInfo rowInfo in template)
				InnerList.Add(cloneItems ? rowInfo.Clone() : rowInfo);
		}

		/// <summary>
		/// Gets collection of all cells.
		/// </summary>
		public CellsCollection Cells
		{
			get { return _cells; }
		}

		/// <summary>
		/// Appends the given number of clones of rowInfo, with a row of cells for each.
		/// </summary>
		public void Add(IRowInfo rowInfo, int count)
		{
			Cells.GridControl.BeginUpdate();
			int index = Count;
			for (int i = 0; i < count; i++)
			{
				IRowInfo r = rowInfo.Clone();
				r.Cells = Cells;
				InnerList.Add(r);
			}
			Cells._internalInsertRowsAt(index, count);
			Recalc();
			Cells.GridControl.EndUpdate(true);
		}

		/// <summary>
		/// Appends rowInfo itself, with a row of cells.
		/// </summary>
		public virtual void Add(IRowInfo rowInfo)
		{
			Cells.GridControl.BeginUpdate();
			rowInfo.Cells = Cells;
			InnerList.Add(rowInfo);
			Cells._internalInsertRowsAt(Count - 1, 1);
			Recalc();
			Cells.GridControl.EndUpdate(true);
		}

		public virtual void AddRange(IRowInfo[] infos)
		{
			Cells.GridControl.BeginUpdate();
			foreach (IRowInfo ri in infos)
				Add(ri);
			Cells.GridControl.EndUpdate(true);
		}

		/// <summary>
		/// Removes length rows from index, with their cells; open editors in them are cancelled,
		/// selections are cut back and the current cell moves to a row that is left.
		/// </summary>
		public void RemoveAt(int index, int length)
		{
			if (length == 0) return;

			GridControl grid = _cells.GridControl;
			grid.BeginUpdate();
			Position oldPos = grid.CurrentCellPos.GetPosition();
			for (int i = index; i < index + length; i++)
				for (int j = 0; j < _cells.Columns.Count; j++)
				{
					if (_cells[i, j].IsEdited)
						grid.StopEdit(new Position(i, j), new System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Escape));
				}

			Cells._internalRemoveRowsAt(index, length);
			for (int i = index + length - 1; i >= index; i--)
			{
				this[i].Cells = null;
				List.RemoveAt(i);
			}

			Selections selections = grid.Selections;
			Range removed = new Range(index, 0, index + length - 1, Math.Max(0, _cells.Columns.Count - 1));
			for (int i = selections.Count - 1; i >= 0; i--)
			{
				Range sel = Range.Normalize(selections[i]);
				if (sel.IntersectsWith(removed))
				{
					int kept = sel.Height - sel.Intersect(removed).Height;
					if (kept > 0)
						selections[i] = new Range(Math.Min(sel.Top, index), sel.Left, Math.Min(sel.Top, index) + kept - 1, sel.Right);
					else
						selections.Remove(selections[i]);
				}
			}

			Position newPos = oldPos;
			if ((oldPos.Row >= index) && (oldPos.Row < index + length))
				newPos.Row = index;
			else if (oldPos.Row >= index + length)
				newPos.Row = newPos.Row - length;
			if (newPos.Row > Count - 1)
				newPos.Row = Count - 1;

			if (_cells.IsValidPosition(newPos))
				grid.CurrentCellPos.SetPosition(newPos, Orientations.Down, Orientations.Up, Orientations.Right);
			else
				grid.CurrentCellPos.SetPosition(Position.Empty);

			Recalc();
			grid.EndUpdate(true);
		}

		internal virtual void RemoveAt(int i)
		{
			RemoveAt(i, 1);
		}

		internal virtual void Remove(IRowInfo rowInfo)
		{
			if (Contains(rowInfo)) RemoveAt(IndexOf(rowInfo), 1);
		}

		public bool Contains(IRowInfo rowInfo)
		{
			return List.Contains(rowInfo);
		}

		/// <summary>
		/// Gets or sets the IRowInfo object at the given index in the collection.
		/// </summary>
		public IRowInfo this[int index]
		{
			get
			{
				if (index >= 0 && Count > index)
					return ((IRowInfo)(InnerList[index]));

				throw new ArgumentOutOfRangeException("index", index,
					string.Format("Row index was out of the range of rows. There were {0} rows present in the collection.", Count));
			}
			set
			{
				((IRowInfo)(InnerList[index])).Cells = null;
				if (value != null) value.Cells = Cells;
				InnerList[index] = value;
			}
		}

		public IRowInfo[] ToArray()
		{
			return (IRowInfo[])InnerList.ToArray(typeof(IRowInfo));
		}

		public void AssignIndexes()
		{
			for (int i = 0; i < Count; i++)
				this[i].Index = i;
		}

		public int IndexOf(IRowInfo rowInfo)
		{
			return InnerList.IndexOf(rowInfo);
		}

		/// <summary>
		/// Gets or sets count of rows that are fixed.
		/// </summary>
		public int FixedCount
		{
			get { return _fixedCount; }
			set
			{
				_fixedCount = value;
				Cells.OnFixedAreaSizeChange();
			}
		}

		/// <summary>
		/// Sorts count rows from lowIndex by the given columns and directions, and marks those
		/// columns as the sort keys.
		/// </summary>
		public void Sort(int lowIndex, int count, int[] colIndexes, bool[] ascending)
		{
			Sort(lowIndex, count, new RowInfoComparer(Cells, colIndexes, ascending));
			Cells.Columns.MarkSortedColumns(colIndexes, ascending);
		}

		/// <summary>
		/// Sorts count rows from lowIndex with the given comparer of IRowInfo.
		/// </summary>
		public void Sort(int lowIndex, int count, IComparer comparer)
		{
			if (count <= 0) return;
			AssignIndexes();
			ArrayList sorted = new ArrayList(InnerList);
			sorted.Sort(lowIndex, count, comparer);
			Sort((IRowInfo[])sorted.ToArray(typeof(IRowInfo)), true);
		}

		/// <summary>
		/// Puts the rows, with their cells, into the order of sortedRows, which holds each row of
		/// this collection once. With refresh the grid is laid out and repainted at once.
		/// </summary>
		public void Sort(IRowInfo[] sortedRows, bool refresh)
		{
			Cells.GridControl.BeginUpdate();
			AssignIndexes();
			for (int i = 0; i < sortedRows.Length; i++)
				SwapRows(i, sortedRows[i].Index);
			Recalc();
			Cells.GridControl.EndUpdate(refresh);
		}

		/// <summary>
		/// Swaps two rows and their cells.
		/// </summary>
		public void SwapRows(int index1, int index2)
		{
			if (index1 == index2) return;
			object tmp = InnerList[index1];
			InnerList[index1] = InnerList[index2];
			InnerList[index2] = tmp;
			Cells._internalSwapRows(index1, index2);
			AssignIndexes();
		}

		public void Recalc()
		{
			Recalc(false);
		}

		/// <summary>
		/// Lays the rows out top to bottom; hidden rows take no height. While the grid is updating
		/// only the indexes are set, unless forced.
		/// </summary>
		public void Recalc(bool forced)
		{
			AssignIndexes();
			if (!Cells.GridControl.IsUpdated || forced)
			{
				float previousBottom = 0;
				for (int i = 0; i < Count; i++)
				{
					this[i].Top = previousBottom;
					if (!this[i].Hidden) previousBottom = this[i].Bottom;
				}
				Cells.RefreshDocumentSize();
				Cells.GridControl.Invalidate(true);
			}
		}

		/// <summary>
		/// Returns total height of not hidden rows.
		/// </summary>
		public float Height
		{
			get
			{
				for (int i = Count - 1; i >= 0; i--) if (!this[i].Hidden) return this[i].Bottom;
				return 0;
			}
		}
	}
}
