using System;
using System.Collections;
using System.ComponentModel;
using System.Text;
using System.Windows.Forms;

namespace ComCtrlsNet.GridControlInternals
{
    /// <summary>
    /// Strongly typed collection of <see cref="Range"/> objects.
    /// </summary>
    /// <remarks><para>See also <see cref="Range"/></para></remarks>
    public class Selections : CollectionWithEvents
    {
        /// <summary>
        /// _isUpdated suspends refresh and change notification, and _hasBeenModified records
        /// whether a change was suppressed meanwhile.
        /// </summary>
        protected GridControl _gridControl;
        protected bool _isUpdated;
        protected bool _hasBeenModified;
            

        #region Constructor

        /// <summary>
        /// Creates a new selections collection object.
        /// </summary>
        public Selections(GridControl gridCtrl)
        {
            _gridControl = gridCtrl;
            // Runs while the collection is still empty, so the grid refreshes and listeners hear
            // of the initial state.
            OnSelectionsChanged();
        }

        #endregion

        #region Private Event Handlers

        private CollectionChangeHandler _BeforeChangeItem;
        private CollectionChangeHandler _AfterChangeItem;
        private EventHandler _SelectionsChanged;

        #endregion
        

        #region Public Event

        public event CollectionChangeHandler BeforeChangeItem
        {
            add { _BeforeChangeItem += value; }
            remove { _BeforeChangeItem -= value; }
        }

        public event CollectionChangeHandler AfterChangeItem
        {
            add { _AfterChangeItem += value; }
            remove { _AfterChangeItem -= value; }
        }

        public event EventHandler SelectionsChanged
        {
            add { _SelectionsChanged += value; }
            remove { _SelectionsChanged -= value; }
        }

        #endregion
        
        #region properties
        /// <summary>
        /// Gets the grid instance.
        /// </summary>
        public GridControl GridControl
        {
            get
            {
                return _gridControl;
            }
        }
        #endregion

        #region Methods

        #region Add
        /// <summary>
        /// Adds a range object to the selections.
        /// </summary>
        /// <param name="r">Defines a cell range.</param>
        /// <returns>range object.</returns>
        public virtual Range Add(Range r)
        {
            List.Add(r);
            OnSelectionsChanged();
            return r;
        }

        /// <summary>
        /// Adds an array of range object to the selections.
        /// </summary>
        /// <param name="ranges">Array of Range objects to add to the selections.</param>
        public virtual void AddRange(Range[] ranges)
        {
            // Each Add already raises the change notice, so the call after the loop raises it once
            // more. A null array is ignored without any notice.
            if (ranges != null)
            {
                foreach (Range r in ranges)
                {
                    Add(r);
                }
                OnSelectionsChanged();
            }
        }
        #endregion

        #region IsUpdated
        /// <summary>
        /// Setting true suspends notifications and clears the pending flag. Setting false raises a
        /// single SelectionsChanged, and only if something changed while suspended.
        /// </summary>
        public bool IsUpdated 
        {
            get 
            {
                return _isUpdated;
            }
            set 
            {
                if (value != _isUpdated)
                {
                    _isUpdated = value;
                    if (value == true)
                    {
                        _hasBeenModified = false;
                    }
                    else if (_hasBeenModified == true)
                    {
                        OnSelectionsChanged();
                    }
                }
            }
        }
        #endregion

        #region Remove
        /// <summary>
        /// Removes a range object from the selections.
        /// </summary>
        /// <param name="r">Defines a cell range.</param>
        public virtual void Remove(Range r)
        {
            List.Remove(r);
            OnSelectionsChanged();
        }

        /// <summary>
        /// Removes all Range objects in the selections. 
        /// </summary>
        public virtual void RemoveAll()
        {
            // Removes from the end, so the indexes not yet visited stay valid while removal shifts
            // the items.
            for (int i = InnerList.Count - 1; i >= 0; i--)
            {
                List.RemoveAt(i);
            }
            OnSelectionsChanged();
        }
        #endregion

        #region Insert
        /// <summary>
        /// Inserts a range object in the selections at the specified index.
        /// </summary>
        /// <param name="index">Zero-based index of the source object.</param>
        /// <param name="r">Defines a cell range.</param>
        public void Insert(int index, Range r)
        {
            List.Insert(index, r);
            OnSelectionsChanged();
        }
        #endregion

        #region Contains
        /// <summary>
        /// Determines whether a Range object is in the selections.
        /// </summary>
        /// <param name="r">Defines a cell range.</param>
        /// <returns>true if found in selections; false otherwise.</returns>
        public bool Contains(Range r)
        {
            return List.Contains(r);
        }
        /// <summary>
        /// Determines whether a position is in the selections.
        /// </summary>
        /// <param name="p">Defines a cell position.</param>
        /// <returns>true if found in selections; false otherwise.</returns>
        public bool Contains(Position p)
        {
            foreach (Range r in this)
            {
                if (r.Contains(p) == true)
                {
                    return true;
                }
            }
            return false;
        }
        #endregion

        #region Indexer

        /// <summary>
        /// Index accessor method.
        /// </summary>
        /// <param name="index">Zero-based index of the source object.</param>
        /// <returns>Range object.</returns>
        public Range this[int index]
        {
            get
            {
                return (Range)List[index];
            }

            // Listeners get the old range before the swap and the new one after. Both events look
            // up the index by value, so an equal range earlier in the list gives that earlier
            // index.
            set
            {
                OnBeforeChangeItem((Range)List[index]);
                List[index] = value;
                OnAfterChangeItem((Range)List[index]);
                OnSelectionsChanged();
            }
        }
        #endregion

        #region ToArray
        /// <summary>
        /// Converts the collection to an array.
        /// </summary>
        /// <returns>Array of Range objects.</returns>
        public Range[] ToArray()
        {
            return (Range[])InnerList.ToArray(typeof(Range));
        }
        #endregion

        #region To String
        /// <summary>
        /// Outputs the object as a string.
        /// </summary>
        public override string ToString()
        {
            return ToString(true);
        }

        /// <summary>
        /// Outputs the object as a string, with the option to show the 'Selection' label at front
        /// </summary>
        public string ToString(bool full)
        {
            return ToString(full,false);
        }


        /// <summary>
        /// Outputs the object as a string, with the option to show the 'Selection' label at front
        /// and to create string based on 'Normalized' parameter
        /// </summary>
        public string ToString(bool full, bool normalized)
        {
            string selStr;            
            if (full)
            {
                selStr = "Selections: ";
            }
            else
            {
                selStr = "";
            }
            foreach (Range r in this)
            {
                // A comma is added only after a range whose text ends in ']', which keeps the
                // label prefix free of a leading comma.
                if (selStr.Length > 0 && selStr[selStr.Length - 1] == ']')
                {
                    selStr += ",";
                }
                selStr += r.ToString(false, normalized);
            }
            return selStr;
        }
        #endregion
        
        #region Sort
        /// <summary>
        /// Sorts the collection using the given comparer.
        /// </summary>
        /// <param name="comparer"><see cref="T:System.Collections.IComparer"/> that defines a compare function.</param>
        public void Sort(IComparer comparer)
        {
            // Sorts the inner list directly, so no change event is raised and the grid is not
            // refreshed.
            InnerList.Sort(comparer);
        }
        #endregion

        #region IndexOf
        /// <summary>
        /// Gets the index of a given Range.
        /// </summary>
        /// <param name="r"><see cref="Range"/> object.</param>
        /// <returns>The index of the Range object if it exists in the collection else -1.</returns>
        public int IndexOf(Range r)
        {
            return List.IndexOf(r);
        }

        #endregion

        #region OnBeforeChangeItem
        protected virtual void OnBeforeChangeItem(Range r)
        {
            if (_BeforeChangeItem != null)
            {
                _BeforeChangeItem(this, new CollectionChangeEventArgs(IndexOf(r), r));
            }
        }
        #endregion

        #region OnAfterChangeItem
        protected virtual void OnAfterChangeItem(Range r)
        {
            if (_AfterChangeItem != null)
            {
                _AfterChangeItem(this, new CollectionChangeEventArgs(IndexOf(r), r));
            }
        }
        #endregion

        #region OnClearComplete
        protected override void OnClearComplete()
        {
            base.OnClearComplete();
            OnSelectionsChanged();
        }

        #endregion

        /// <summary>
        /// An index equal to Count appends, a smaller index replaces that range, and a larger index
        /// is ignored.
        /// </summary>
        public virtual void SelectRange(Range r, int index)
        {
            if (this.Count == index)
            {
                this.Add(r);
            }
            else if (this.Count > index)
            {
                this[index] = r;
            }
        }

        /// <summary>
        /// Makes the ranges non-overlapping, walking each later range against every earlier one. A
        /// range contained in another collapses into the larger one at the earlier index. With a
        /// partial overlap, a range whose full width or full height lies inside the overlap is
        /// trimmed on one side to just outside it. Ranges that only cross stay as they are. Any
        /// exception ends the pass silently, leaving the ranges partly merged.
        /// </summary>
        public virtual void RemoveOverlays()
        {
            bool gridUpdating = false;
            try
            {
                gridUpdating = _gridControl.BeginUpdate();

                for (int i = Count - 1;i > 0; i--)
                {
                    for (int j = i - 1; j >= 0; j--)
                    {
                        Range recenter = this[i];
                        // The overlap is tested before removal, and each removal ends the inner
                        // loop, so index i never points past a removed item.
                        if (recenter.IntersectsWith(this[j]))                        {
                            if (this[j].Contains(this[i]))
                            {
                                this.RemoveAt(i);
                                break;
                            }
                            else if (this[i].Contains(this[j]))
                            {
                                this[j] = this[i];
                                this.RemoveAt(i);
                                break;
                            }
                            else
                            {
                                Range clip = this[i].Intersect(this[j]);
                                Range temp;
                                if (this[j].Left == clip.Left && this[j].Right == clip.Right ||
                                        this[j].Top == clip.Top && this[j].Bottom == clip.Bottom)
                                {
                                    // Normalizes so that Left and Top are the start edges before
                                    // one side is cut. For example, columns 2 to 8 overlapped on 6
                                    // to 8 become 2 to 5.
                                    temp = Range.Normalize(this[j]);
                                    if (temp.Left != clip.Left && temp.Right == clip.Right)
                                        temp.EndPosition = new Position(temp.Bottom, clip.Left -  1);
                                    else if (temp.Right != clip.Right && temp.Left == clip.Left)
                                        temp.StartPosition = new Position(temp.Top, clip.Right+1);
                                    else if (temp.Top != clip.Top && temp.Bottom == clip.Bottom)
                                        temp.EndPosition = new Position(clip.Top - 1, temp.Right);
                                    else if (temp.Bottom != clip.Bottom && temp.Top == clip.Top)
                                        temp.StartPosition = new Position(clip.Bottom + 1, temp.Left);
                                    this[j] = temp;
                                }

                                
                                else if (this[i].Left == clip.Left && this[i].Right == clip.Right ||
                                    this[i].Top == clip.Top && this[i].Bottom == clip.Bottom)
                                {
                                    temp = Range.Normalize(this[i]);
                                    if (temp.Left != clip.Left)
                                        temp.EndPosition = new Position(temp.Bottom, clip.Left - 1);
                                    else if (temp.Right != clip.Right)
                                        temp.StartPosition = new Position(temp.Top, clip.Right + 1);
                                    else if (temp.Top != clip.Top)
                                        temp.EndPosition = new Position(clip.Top - 1, temp.Right);
                                    else if (temp.Bottom != clip.Bottom)
                                        temp.StartPosition = new Position(clip.Bottom + 1, temp.Left);
                                    this[i] = temp;
                                }
                            }
                        }
                    }
                } 
            }
            catch
            {}
            finally
            {
                // Only the call that actually started the update ends it, so nested updates from a
                // caller stay open.
                if (gridUpdating)
                {
                    _gridControl.EndUpdate(false);
                    _gridControl.Refresh();
                }
            }
        }
        // GetClipboardData
        //  Returns the visible rows and columns of the first selected range as a string.
        //  Cells are quoted, separated by tabs, rows by new lines.
        // Return Value: the clipboard text
        //  null if there is no selection or the requested type is not string
        public virtual object GetClipboardData(Type destinationType)
        {
            // Only the first range is copied, and hidden rows and columns are skipped. For
            // example, a 2x2 range gives "a"<tab>"b", a line break, then "c"<tab>"d".
            if (Count > 0 && destinationType == typeof(string))
            {
                Range range = this[0];
                StringBuilder rowsText = new StringBuilder();

                bool firstRow = true;
                for (int row = range.Top; row <= range.Bottom; row++)
                {
                    if (!_gridControl.Rows[row].Hidden)
                    {
                        if (!firstRow)
                            rowsText.Append(Environment.NewLine);
                        else
                            firstRow = false;
                        bool firstCell = true;
                        for (int col = range.Left; col <= range.Right; col++)
                        {
                            if (!_gridControl.Columns[col].Hidden)
                            {
                                if (!firstCell)
                                    rowsText.Append("\t");
                                else
                                    firstCell = false;
                                // Quotes are added without escaping, so a cell value that holds a
                                // quote is written as it stands.
                                rowsText.Append("\"" + _gridControl.Cells[row, col].CellBehavior.GetClipboardData(typeof(string)) + "\"");
                            }
                        }
                    }
                }
                return rowsText.ToString();
            }
            // Default return
            return null;
        }

        /// <summary>
        /// Adds three entries that act on the selection. The ID strings let other code find these
        /// items in the menu.
        /// </summary>
        public virtual void OnContextMenuPopup(GridPanel senderPanel, Position mouseCellPos, ContextMenuEx contextMenu)
        {
            MenuItemEx mi;

            mi = new MenuItemEx("Sel: Best Height of Selected Rows", new EventHandler(OnCMBestRowsHeight));
            mi.ID = "miBestRowHeight";
            contextMenu.MenuItems.Add(mi);

            mi = new MenuItemEx("Sel: Best Width of Selected columns", new EventHandler(OnCMBestColsWidth));
            mi.ID = "miBestColumnWidth";
            contextMenu.MenuItems.Add(mi);

            mi = new MenuItemEx("Sel: Copy", new EventHandler(OnCMCopy));
            mi.ID = "miCopy";
            contextMenu.MenuItems.Add(mi);
        }


        /// <summary>
        /// Only the first range is used. With an empty collection, nothing is done.
        /// </summary>
        protected void OnCMBestRowsHeight(object sender, EventArgs e)
        {
            if (Count == 0) return;
            this.GridControl.BeginUpdate();
            this.GridControl.CreateGraphics();
            for (int rowIndex = this[0].Top; rowIndex <= this[0].Bottom; rowIndex++)
                this.GridControl.Cells.Rows[rowIndex].SetBestRowHeight();
            this.GridControl.EndUpdate(true);
        }

        protected void OnCMBestColsWidth(object sender, EventArgs e)
        {
            if (Count == 0) return;
            this.GridControl.BeginUpdate();
            for (int columnIndex = this[0].Left; columnIndex <= this[0].Right; columnIndex++)
                this.GridControl.Cells.Columns[columnIndex].SetBestColumnWidth();
            this.GridControl.EndUpdate(true);
        }

        protected void OnCMCopy(object sender, EventArgs e)
        {
            // Passing true keeps the text on the clipboard after the application exits.
            object data = GetClipboardData(typeof(string));
            if (data != null)
                Clipboard.SetDataObject(data, true);
        }

        #endregion
       
        #region Protected Methode

        /// <summary>
        /// Refreshes and notifies only when a grid is set and updates are not suspended. Otherwise
        /// it only records that a change is pending.
        /// </summary>
        protected void OnSelectionsChanged()
        {
            if (_gridControl != null && _isUpdated == false)
            {
                _gridControl.Refresh();
                if (_SelectionsChanged != null) _SelectionsChanged(this, EventArgs.Empty);
            }
            else
            {
                _hasBeenModified = true;
            }
        }
        #endregion
    }

    /// <summary>
    /// Orders ranges by Top only. Ranges with the same Top, and any non-Range objects, compare as
    /// equal.
    /// </summary>
    public class SelectionsComparer : IComparer
    {
        public int Compare(object x, object y)
        {
            if (x is Range && y is Range)
            {
                Range r1 = (Range)x;
                Range r2 = (Range)y;
                if (r1.Top < r2.Top) return -1;
                if (r1.Top > r2.Top) return +1;
            }
            return 0;
        }
    }
}
