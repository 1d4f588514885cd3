using System;
using System.Collections;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// Collection of IColumnInfo.
	/// </summary>
	public class ColInfoCollection : CollectionWithEvents
	{
		/// <summary>
		/// Collection of all cells.
		/// </summary>
		protected CellsCollection _cells;

		/// <summary>
		/// Count of columns containing fixed cells.
		/// </summary>
		protected int _fixedCount;

		/// <summary>
		/// Initializes a new instance of ColInfoCollection class.
		/// </summary>
		/// <param name="cells">Collection of all cells.</param>
		public ColInfoCollection(CellsCollection cells)
		{
			_cells = cells;
		}

		/// <summary>
		/// Initializes a new instance of ColInfoCollection class.
		/// </summary>
		/// <param name="cells">Collection of all cells.</param>
		public ColInfoCollection(CellsCollection cells, IColumnInfo[] colInfos) : this(cells)
		{
			AddRange(colInfos);
		}

		/// <summary>
		/// Initializes a new instance of ColInfoCollection class.
		/// </summary>
		/// <param name="template">The instance of ColInfoCollection class used as a template.</param>
		/// <param name="cloneItems">True to clone columns items, false to just copy reference of columns items.</param>
		public ColInfoCollection(ColInfoCollection template, bool cloneItems) : this(template._cells)
		{
			if (cloneItems)
			{
				foreach (IColumnInfo colInfo in template)
					Add(colInfo.Clone());
			}
			else
			{
				InnerList.AddRange(template.ToArray());
			}
		}
		
		/// <summary>
		/// Gets collection of all cells.
		/// </summary>
		public CellsCollection Cells
		{
			get { return _cells; }
		}

		/// <summary>
		/// Appends specified number of clones of the given ColumnInfo to the 
		/// end of this collection.
		/// </summary>
		/// <param name="colInfo">ColumnInfo to do clone.</param>
		/// <param name="count">Count of clones.</param>
		public void Add(IColumnInfo colInfo, int count)
		{
			// BeginUpdate and EndUpdate bracket the whole batch so the grid does not redraw once
			// per clone.
			Cells.GridControl.BeginUpdate();
			for (int i = 0; i < count; i++)
			{
				IColumnInfo c = colInfo.Clone();
				c.Cells = Cells;
				List.Add(c);
			}
			// The clones are already in the list at this point, so Count includes them and the
			// cell grid is asked to open columns where the clones begin.
			Cells._internalInsertColumnsAt(Count - count, count);
			// Indexes are reassigned after the cell grid changes so every column's Index matches
			// its place in the list.
			AssignIndexes();
			Cells.GridControl.EndUpdate(true);
		}

		/// <summary>
		/// Appends specified ColumnInfo to the end of this collection.
		/// </summary>
		/// <param name="colInfo">The ColumnInfo to add to this collection.</param>
		public virtual void Add(IColumnInfo colInfo)
		{
			Add(colInfo, 1);
		}

		/// <summary>
		/// Appends the ColumnInfos of the specified array to the end of this collection.
		/// </summary>
		/// <param name="infos">The instances of ColumnInfo.</param>
		public virtual void AddRange(IColumnInfo[] infos)
		{
			Cells.GridControl.BeginUpdate();

			if (infos != null)
			{
				foreach (IColumnInfo ci in infos)
				{
					ci.Cells = Cells;
					// Each item is added as given; the call below opens the cell columns for the
					// whole batch.
					List.Add(ci);
				}
			}
			// infos.Length is read even when infos is null, so a null array throws here after the
			// null check above.
			Cells._internalInsertColumnsAt(Count - infos.Length, infos.Length);
			AssignIndexes();

			Cells.GridControl.EndUpdate(true);
		}

		/// <summary>
		/// Removes the specified number of ColumnInfo instances from this collection
		///  starting from the specified index.
		/// </summary>
		/// <param name="index">Index of ColumnInfo to remove.</param>
		/// <param name="length">Number of ColumnInfo to remove.</param>
		public void RemoveAt(int index, int length)
		{
			if (length == 0) return;

			Cells.GridControl.BeginUpdate();
			// The current cell position is captured before removal so it can be moved onto a
			// column that still exists afterwards.
			Position oldPos = _cells.GridControl.CurrentCellPos.GetPosition();
			for (int i = index; i < index + length; i++)
				for (int j = 0; j < _cells.Rows.Count; j++)
				{
					// Open editors in the doomed columns are stopped as if Escape were pressed, so
					// their edits are thrown away rather than saved.
					if ((_cells[j, i]).IsEdited) _cells.GridControl.StopEdit(new Position(j, i), 
						new System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.Escape) );
				}

			// Columns are detached from the cell collection before they leave the list so they no
			// longer refer back to it.
			for (int i = index + length - 1; i >= index; i--) this[i].Cells = null;
			InnerList.RemoveRange(index, length);
			Cells._internalRemoveColumnsAt(index, length);

			Selections selections = _cells.GridControl.Selections;
			Range aSelection;
			for (int i = selections.Count - 1; i >= 0; i--)
			{
				aSelection = selections[i];
				// A selection touching the removed span is narrowed by one column, whatever length
				// was removed, or dropped once it is a single column wide.
				if (aSelection.IntersectsWith(new Range(0, index, _cells.Rows.Count - 1, index + length - 1)))
				{
					if (aSelection.Width > 1)
						aSelection.Width = aSelection.Width - 1;
					else
						selections.Remove(aSelection);
				}
			}

			Position newPos = oldPos;
			// A current cell inside the removed span moves to the first column after it; one to
			// its right shifts left by length. For example, removing 2 columns at 3 moves column 7
			// to 5.
			if ((oldPos.Column >= index) && (oldPos.Column < index + length))
			{
				newPos.Column = index;
			}
			else if (oldPos.Column >= index + length)
			{
				newPos.Column = newPos.Column - length;
			}
			// This clamp covers removal of the last columns; with no columns left the index
			// becomes -1 and the position fails validation.
			if (newPos.Column > _cells.Columns.Count - 1) 
				newPos.Column = _cells.Columns.Count - 1;

			if (_cells.IsValidPosition(newPos)) 
				(_cells.GridControl.CurrentCellPos).SetPosition(newPos, new Orientations[] {Orientations.Down, Orientations.Up, Orientations.Left});
			else 
				_cells.GridControl.CurrentCellPos.SetPosition(Position.Empty);

			Recalc();
			Cells.GridControl.EndUpdate(true);
		}

		/// <summary>
		/// Removes the specified ColInfo from this collection.
		/// </summary>
		/// <param name="colInfo">The ColInfo to remove from collection</param>
		internal virtual void Remove(IColumnInfo colInfo)
		{
			if (Contains(colInfo)) RemoveAt(base.IndexOf(colInfo), 1);
		}

		/// <summary>
		/// Removes all colInfo in this collection.
		/// </summary>
		internal virtual void RemoveAll()
		{
			// RemoveAt with length zero returns at once, so clearing an empty collection does
			// nothing.
			RemoveAt(0, InnerList.Count);
		}

		/// <summary>
		/// Removes the ColumnInfo at the specified index from this collection.
		/// </summary>
		/// <param name="i">The index of the ColumnInfo.</param>
		internal virtual void RemoveAt(int i)
		{
			RemoveAt(i, 1);	
		}

		/// <summary>
		/// NotImplemented. Inserts a ColumnInfo into this collection at the specified index.
		/// </summary>
		/// <param name="index">The index in this collection at which to insert the ColumnInfo into this 
		/// collection.</param>
		/// <param name="colInfo">The ColInfo to insert into this collection.</param>
		internal void Insert(int index, IColumnInfo colInfo)
		{
			throw new NotImplementedException("Insert methods are not implemented yet");
		}

		/// <summary>
		/// Determines whether this collection contains the specified ColInfo.
		/// </summary>
		/// <param name="colInfo">The ColumnInfo to locate in this collection.</param>
		/// <returns>true if this collection contains the specified ColInfo; otherwise, false.</returns>
		public bool Contains(IColumnInfo colInfo)
		{
			return List.Contains(colInfo);
		}

		/// <summary>
		/// Gets or sets the IColumnInfo object at the given index in the collection.
		/// </summary>
		public IColumnInfo this[int index]
		{
			get
			{
				// Only the upper bound is checked here; a negative index reaches the inner list,
				// which throws its own exception.
				if (Count > index)
					return ((IColumnInfo)(List[index]));
				
			    throw new ArgumentOutOfRangeException("index", index,
					string.Format("Column index was out of the range of columns. There were {0} columns present in the collection.", Count));
			}
			set
			{
				((IColumnInfo)(List[index])).Cells = null;
				if (value != null) value.Cells = Cells;
				List[index] = value;
			}
		}

		/// <summary>
		/// Gets IColumnInfo object with given ID.
		/// </summary>
		public IColumnInfo this[string id]
		{
			get
			{
				foreach (IColumnInfo c in this)
					if (c.ID == id) 
						return this[c.Index];

				throw new ArgumentException(string.Format("Columns collection doesn't contain column ID='{0}'", id));
			}
			set
			{
				foreach (IColumnInfo c in this)
					if (c.ID == id)
					{
						this[c.Index] = value;
						return;
					}

				throw new ArgumentException(string.Format("Columns collection doesn't contain column with ID='{0}'", id));
			}
		}

		/// <summary>
		/// Copies items of collection to an ColumnInfo[].
		/// </summary>
		public IColumnInfo[] ToArray()
		{
			return (IColumnInfo[])InnerList.ToArray(typeof(IColumnInfo));
		}

		/// <summary>
		/// Assigns indexes.
		/// </summary>
		public void AssignIndexes()
		{
			for(int i = 0; i < Count; i++)
				this[i].Index = i;
		}

		public int IndexOf(IColumnInfo colInfo)
		{
			return List.IndexOf(colInfo);
		}

		/// <summary>
		/// Gets or sets count columns that are fixed.
		/// </summary>
		public int FixedCount
		{
			get {return _fixedCount;}
			set
			{
				// The cells are told about the new fixed area after the count is stored, so they
				// read the new value.
				_fixedCount = value;
				Cells.OnFixedAreaSizeChange();
			}
		}

		/// <summary>
		/// Returns number of visible columns in the collection.
		/// </summary>
		/// <returns></returns>
		public int CountVisibleColumns()
		{
			int count = 0;
			foreach (IColumnInfo colInfo in this)
				if (!colInfo.Hidden)
					count++;

			return count;
		}

		/// <summary>
		/// Sorts the elements in a range of ColumnInfo collection.
		/// </summary>
		/// <param name="lowIndex">The starting index of the range to sort.</param>
		/// <param name="count">The number of elements in the range to sort.</param>
		/// <param name="comparer">IComparer used for comparing ColumnInfo's</param>
		public void Sort(int lowIndex, int count, IComparer comparer)
		{
			Cells.GridControl.BeginUpdate();
			// A shallow copy is sorted so the live list stays in step with the cell grid until the
			// swaps below move both together.
			ColInfoCollection rowsCopy = new ColInfoCollection(this, false);
			rowsCopy.SortInternal(lowIndex, count, comparer);
			Sort(rowsCopy.ToArray());
			// The copy shares its columns with this collection, so it is cleared to drop its
			// references without touching the grid.
			rowsCopy.Clear();

			Cells.GridControl.EndUpdate(true);
		}

		/// <summary>
		/// Sorts the elements in a range of ColumnInfo collection using the specified comparers.
		/// </summary>
		/// <param name="lowIndex">The starting index of the range to sort.</param>
		/// <param name="count">The number of elements in the range to sort.</param>
		/// <param name="colIndexes">Identifies the data you want to compare.</param>
		/// <param name="ascending">Directions in which each column is sorted.</param>
		public void Sort(int lowIndex, int count, int[] colIndexes, bool[] ascending)
		{
			Sort(lowIndex, count, new ColumnInfoComparer(Cells, colIndexes, ascending));
		}

		/// <summary>
		/// Sorts columns. ColumnInfo must be valid.
		/// </summary>
		/// <param name="sortedColumns"></param>
		public void Sort(IColumnInfo[] sortedColumns)
		{
			
			Cells.GridControl.BeginUpdate();

			// Each swap puts the wanted column at position i; AssignIndexes inside SwapColumns
			// keeps Index current for the next lookup.
			for (int i = 0;i < sortedColumns.Length;i++)
				SwapColumns(i, sortedColumns[i].Index);
			Recalc();
			Cells.GridControl.EndUpdate(true);
		}

		/// <summary>
		/// Sorts the elements in a range of ColumnInfo using the specified comparer.
		/// </summary>
		/// <param name="comparer">IComparer used for comparing ColumnInfo instances.</param>
		private void SortInternal(int lowIndex, int count, IComparer comparer)
		{
			InnerList.Sort(lowIndex, count, comparer);
		}

		/// <summary>
		/// Swaps two columns.
		/// </summary>
		public void SwapColumns(int index1, int index2)
		{
			if (index1 == index2) return;
			IColumnInfo tmp = this[index1];
			this[index1] = this[index2];
			this[index2] = tmp;
			// The column now at index1 was detached by the setter for index2 when it was the same
			// object, so it is attached again.
			this[index1].Cells = Cells;
			// Cell data is swapped together with the column objects so each column keeps its own
			// cells.
			Cells._internalSwapColumns(index1, index2);
			AssignIndexes();
		}

		/// <summary>
		/// Recalculate coordinates of columns. If control is updated Recalc do nothing. 
		/// </summary>
		public void Recalc()
		{
			Recalc(false);
		}

		/// <summary>
		/// Recalculate coordinates of columns or columns are updating.
		/// </summary>
		/// <param name="forced">True to recalc regardless of updating is locked. False otherwise.</param>
		public void Recalc(bool forced)
		{
			AssignIndexes();
			// While an update is open, only indexes are refreshed; layout and painting wait unless
			// forced.
			if (!Cells.GridControl.IsUpdated||forced)
			{
				if(Count > 0)
				{
					float previousRight = 0;
					for(int i = 0; i < Count; i++)
					{
						this[i].Index = i;
						// Hidden columns take the same Left as the next column and do not move it.
						// For example, widths 10, hidden 20, 30 give Lefts 0, 10, 10.
						this[i].Left = previousRight;
						if(!this[i].Hidden) previousRight = this[i].Right;
					}
				}
				Cells.RefreshDocumentSize();
				Cells.GridControl.Invalidate(true);
				Cells.GridControl.Refresh();
			}
		}

		/// <summary>
		/// Returns total width of not hidden columns.
		/// </summary>
		public float Width
		{
			get
			{
				// Width is the Right edge of the last visible column, which equals the sum of
				// visible widths because Recalc lays them out end to end.
				for(int i = Count - 1; i >= 0; i--) if (!this[i].Hidden) return this[i].Right; 
				return 0;
			}
		}

		/// <summary>
		/// Marks columns with defined indexes as sorted.
		/// </summary>
		/// <param name="colIndexes">Array of columns to mark.</param>
		/// <param name="ascending">Array of directions of columns.</param>
		public void MarkSortedColumns(int[] colIndexes, bool[] ascending)
		{
			foreach (IColumnInfo info in Cells.Columns)
			{
				info.SortingFlags = SortingFlags.None;
				info.SortingPriority = 0;
			}

			// Priority starts at 1 in the order given; 0 means not sorted. ascending must be at
			// least as long as colIndexes.
			for(int i = 0; i < colIndexes.Length; i++)
			{
				IColumnInfo column = Cells.Columns[colIndexes[i]];
				column.SortingPriority = i + 1;
				if (ascending[i])
					column.SortingFlags = SortingFlags.Ascending;
				else
					column.SortingFlags = SortingFlags.Descending;
			}
		}

		/// <summary>
		/// Returns index of first visible column.
		/// </summary>
		/// <param name="excludeFixedColumns">True to return first visible column in scrollable area. False to return first visible column.</param>
		/// <returns>Index of first visible column.</returns>
		public int GetFirstVisibleColumnIndex(bool excludeFixedColumns)
		{
			// The search starts at FixedCount so fixed columns are skipped. Every search here
			// returns -1 when no visible column is found.
			for(int i = (excludeFixedColumns ? FixedCount : 0); i < Count; i++)
			{
				if(!this[i].Hidden) return i;
			}
			return -1;
		}

		/// <summary>
		/// Returns index of first visible column before the specified column.
		/// </summary>
		/// <param name="startIndex">Index of column where is searching begin.</param>
		/// <returns>Index of first visible column before the specified column.</returns>
		public int GetPreviousVisibleColumnIndex(int startIndex)
		{
			for(int i = startIndex - 1; i >= 0; i--)
			{
				if(!this[i].Hidden) return i;
			}
			return -1;
		}

		/// <summary>
		/// Returns index of first visible column after the specified column.
		/// </summary>
		/// <param name="startIndex">Index of column where is searching begin.</param>
		/// <returns>Index of first visible column after the specified column.</returns>
		public int GetNextVisibleColumnIndex(int startIndex)
		{
			for(int i = startIndex + 1; i < Count; i++)
			{
				if(!this[i].Hidden) return i;
			}
			return -1;
		}

		/// <summary>
		/// Returns index of last visible column.
		/// </summary>
		/// <returns>Index of last visible column.</returns>
		public int GetLastVisibleColumnIndex()
		{
			for(int i = Count - 1; i >= 0; i--)
			{
				if(!this[i].Hidden) return i;
			}
			return -1;
		}
	}
}
