// Part of the stand-in for the data grid: its data columns (values of the bound table's view), display columns
// (visibility, width, cell styles) and the list of selected rows.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;
using System.Drawing;
using System.Windows.Forms;

namespace C1.Win.C1TrueDBGrid
{
    /// <summary>
    /// Data and display columns are made on first use for each index and keep a reference to the
    /// grid. They read the bound view on every access, so they follow a rebinding without being
    /// rebuilt. Display columns push visibility and width straight onto the DataGridView's columns
    /// when those exist, and otherwise keep the values for ApplyLayout to apply after binding. The
    /// selected-row list reapplies itself to the grid's rows after every change.
    /// </summary>
    public class C1DataColumnCollection : IEnumerable
    {
        private readonly C1TrueDBGrid m_grid;
        private readonly List<C1DataColumn> m_cols = new List<C1DataColumn>();

        internal C1DataColumnCollection(C1TrueDBGrid grid) { m_grid = grid; }

        public int Count { get { DataView v = m_grid.View; return v == null ? 0 : v.Table.Columns.Count; } }

        public C1DataColumn this[int index]
        {
            get
            {
                while (m_cols.Count <= index) m_cols.Add(new C1DataColumn(m_grid, m_cols.Count));
                return m_cols[index];
            }
        }

        public C1DataColumn this[string name]
        {
            get { DataView v = m_grid.View; return this[v.Table.Columns.IndexOf(name)]; }
        }

        public IEnumerator GetEnumerator()
        {
            for (int i = 0; i < Count; i++) yield return this[i];
        }
    }

    public class C1DataColumn
    {
        private readonly C1TrueDBGrid m_grid;
        private readonly int m_index;
        private SortDirEnum m_sort;
        private string m_caption;

        internal C1DataColumn(C1TrueDBGrid grid, int index)
        {
            m_grid = grid;
            m_index = index;
            ValueItems = new ValueItems(this);
        }

        internal int Index { get { return m_index; } }
        internal C1TrueDBGrid Grid { get { return m_grid; } }

        public string Caption
        {
            get { return m_caption ?? (m_grid.View != null ? m_grid.View.Table.Columns[m_index].Caption : ""); }
            set { m_caption = value; m_grid.ApplyLayout(); }
        }

        public string DataField { get { return m_grid.View.Table.Columns[m_index].ColumnName; } }

        public ValueItems ValueItems { get; private set; }

        /// <summary>Value in a row of the view.</summary>
        public object CellValue(int row)
        {
            DataView v = m_grid.View;
            if (v == null || row < 0 || row >= v.Count) return null;
            return v[row][m_index];
        }

        public string CellText(int row) { return Convert.ToString(CellValue(row)); }

        /// <summary>Value in the current row.</summary>
        public object Value
        {
            get { return CellValue(m_grid.Row); }
            set { m_grid[m_grid.Row, m_index] = value; }
        }

        public string Text
        {
            get { return CellText(m_grid.Row); }
            set { Value = value; }
        }

        public SortDirEnum SortDirection
        {
            get { return m_sort; }
            set
            {
                m_sort = value;
                DataView v = m_grid.View;
                if (v != null && value != SortDirEnum.None)
                    v.Sort = "[" + v.Table.Columns[m_index].ColumnName + "]" + (value == SortDirEnum.Descending ? " DESC" : " ASC");
            }
        }
    }

    public class ValueItems
    {
        private readonly C1DataColumn m_column;
        private PresentationEnum m_presentation;

        internal ValueItems(C1DataColumn column) { m_column = column; }

        /// <summary>CheckBox shows the column's values as check boxes (the bound column is Boolean, so it does already).</summary>
        public PresentationEnum Presentation
        {
            get { return m_presentation; }
            set { m_presentation = value; }
        }
    }

    public class Split
    {
        private readonly C1TrueDBGrid m_grid;

        internal Split(C1TrueDBGrid grid)
        {
            m_grid = grid;
            DisplayColumns = new C1DisplayColumnCollection(grid);
        }

        public C1DisplayColumnCollection DisplayColumns { get; private set; }
        /// <summary>Height above the rows: the column headers of the grid.</summary>
        public int CaptionHeight { get { return m_grid.ColumnHeadersVisible ? m_grid.ColumnHeadersHeight : 0; } set { } }
    }

    public class C1DisplayColumnCollection
    {
        private readonly C1TrueDBGrid m_grid;
        private readonly List<C1DisplayColumn> m_cols = new List<C1DisplayColumn>();

        internal C1DisplayColumnCollection(C1TrueDBGrid grid) { m_grid = grid; }

        public int Count { get { return m_grid.Columns.Count; } }

        public C1DisplayColumn this[int index]
        {
            get
            {
                while (m_cols.Count <= index) m_cols.Add(new C1DisplayColumn(m_grid, m_cols.Count));
                return m_cols[index];
            }
        }

        internal void Clear() { m_cols.Clear(); }
    }

    public class C1DisplayColumn
    {
        private readonly C1TrueDBGrid m_grid;
        private readonly int m_index;
        private bool m_visible = true;
        private int m_width = 100;

        internal C1DisplayColumn(C1TrueDBGrid grid, int index)
        {
            m_grid = grid;
            m_index = index;
            Style = new Style();
        }

        internal bool WidthSet;

        public bool Visible
        {
            get { return m_visible; }
            set { m_visible = value; if (m_index < m_grid.GridColumns.Count) m_grid.GridColumns[m_index].Visible = value; }
        }

        public int Width
        {
            get { return m_index < m_grid.GridColumns.Count ? m_grid.GridColumns[m_index].Width : m_width; }
            set { m_width = value; WidthSet = true; if (m_index < m_grid.GridColumns.Count) m_grid.GridColumns[m_index].Width = value; }
        }

        public bool FetchStyle { get; set; }
        public Style Style { get; private set; }

        public void AutoSize()
        {
            if (m_index < m_grid.GridColumns.Count) m_grid.AutoResizeColumn(m_index, DataGridViewAutoSizeColumnMode.AllCells);
        }
    }

    public class Style
    {
        public Color BackColor { get; set; }
        public Color ForeColor { get; set; }
        public Font Font { get; set; }
        public AlignHorzEnum HorizontalAlignment { get; set; }
    }

    /// <summary>The selected rows, as row numbers of the view; the grid highlights them.</summary>
    public class SelectedRowCollection : IEnumerable
    {
        private readonly C1TrueDBGrid m_grid;
        private readonly List<int> m_rows = new List<int>();

        internal SelectedRowCollection(C1TrueDBGrid grid) { m_grid = grid; }

        public int Count { get { return m_rows.Count; } }
        public int this[int index] { get { return m_rows[index]; } }
        public int Add(int row) { m_rows.Add(row); Show(); return m_rows.Count - 1; }
        public int IndexOf(int row) { return m_rows.IndexOf(row); }
        public void RemoveAt(int index) { m_rows.RemoveAt(index); Show(); }
        public void Clear() { m_rows.Clear(); Show(); }
        public IEnumerator GetEnumerator() { return m_rows.GetEnumerator(); }

        internal void Show()
        {
            DataGridViewRowCollection rows = m_grid.Rows;
            for (int r = 0; r < rows.Count; r++)
            {
                bool sel = m_rows.Contains(r);
                if (rows[r].Selected != sel) rows[r].Selected = sel;
            }
        }
    }

    public class GridFrame { public int CaptionHeight { get { return 0; } } }

    public class GridLines
    {
        public Color Color { get; set; }
        public LineStyleEnum Style { get; set; }
    }
}
