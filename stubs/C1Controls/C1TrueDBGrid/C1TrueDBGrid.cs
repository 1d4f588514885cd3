// Stand-in for the third-party data grid (C1.Win.C1TrueDBGrid.C1TrueDBGrid) over the standard DataGridView. The grid
// shows its DataSource (a DataTable); row numbers are those of the table's view (sorted as the columns ask), the
// selected rows are a list of row numbers, and the grid's events (FetchCellStyle, BeforeColEdit, AfterColUpdate,
// ColResize, RowColChange, SelChange) are raised from the DataGridView's own. Print preview draws the rows as text;
// ExportToExcel writes an Excel XML spreadsheet. Layout settings that the designer code sets are kept and not used.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.IO;
using System.Security;
using System.Windows.Forms;

namespace C1.Win.C1TrueDBGrid
{
    /// <summary>
    /// Hooks the DataGridView's events in the constructor and raises the grid's own events from
    /// them. Display settings are held in one Split, and after each binding ApplyLayout copies its
    /// display columns onto the generated columns and reselects the stored row list. Binding a
    /// different table clears those display columns, while rebinding the same table keeps them. Row
    /// and column numbers are those of the base control, which follow the table's default view.
    /// </summary>
    public delegate void FetchCellStyleEventHandler(object sender, FetchCellStyleEventArgs e);
    public delegate void BeforeColEditEventHandler(object sender, BeforeColEditEventArgs e);
    public delegate void ColEventHandler(object sender, ColEventArgs e);
    public delegate void ColResizeEventHandler(object sender, ColResizeEventArgs e);
    public delegate void RowColChangeEventHandler(object sender, RowColChangeEventArgs e);
    public delegate void CancelEventHandler(object sender, CancelEventArgs e);

    public partial class C1TrueDBGrid : DataGridView
    {
        private readonly C1DataColumnCollection m_columns;
        private readonly Split m_split;
        private readonly SelectedRowCollection m_selected;
        private MultiSelectEnum m_multiSelect = MultiSelectEnum.Simple;
        private int m_lastRow = -1, m_lastCol = -1;
        private DataTable m_boundTable;

        public C1TrueDBGrid()
        {
            m_columns = new C1DataColumnCollection(this);
            m_split = new Split(this);
            m_selected = new SelectedRowCollection(this);
            PrintInfo = new PrintInfo(this);
            PreviewInfo = new PreviewInfo();
            Frame = new GridFrame();
            RowDivider = new GridLines();
            Images = new List<Image>();
            SelectionMode = DataGridViewSelectionMode.FullRowSelect;
            AllowUserToAddRows = false;
            AllowUserToDeleteRows = false;
            RowHeadersWidth = 20;
            BackgroundColor = SystemColors.Window;
            DataBindingComplete += (s, e) => ApplyLayout();
            DataSourceChanged += OnDataSourceChanged;
            CellBeginEdit += OnCellBeginEdit;
            CellContentClick += (s, e) => { if (CurrentCell is DataGridViewCheckBoxCell) CommitEdit(DataGridViewDataErrorContexts.Commit); };
            CellValueChanged += (s, e) => { if (e.RowIndex >= 0 && AfterColUpdate != null) AfterColUpdate(this, new ColEventArgs(e.ColumnIndex)); };
            CellFormatting += OnCellFormatting;
            ColumnWidthChanged += (s, e) => { if (ColResize != null) ColResize(this, new ColResizeEventArgs(e.Column.Index)); };
            CurrentCellChanged += OnCurrentCellChanged;
            // Binding and parse errors of the DataGridView are dropped without a dialog or
            // exception, so a value that fails to convert leaves the cell as it was.
            DataError += (s, e) => e.ThrowException = false;
        }

        public event FetchCellStyleEventHandler FetchCellStyle;
        public event BeforeColEditEventHandler BeforeColEdit;
        public event ColEventHandler AfterColUpdate;
        public event ColResizeEventHandler ColResize;
        public event RowColChangeEventHandler RowColChange;
        public event CancelEventHandler SelChange;

        /// <summary>The view of the bound table, in the order the grid shows it.</summary>
        internal DataView View
        {
            get
            {
                DataTable t = DataSource as DataTable;
                if (t != null) return t.DefaultView;
                return DataSource as DataView;
            }
        }

        [Browsable(false)] public new C1DataColumnCollection Columns { get { return m_columns; } }
        internal DataGridViewColumnCollection GridColumns { get { return base.Columns; } }
        [Browsable(false)] public new SelectedRowCollection SelectedRows { get { return m_selected; } }

        /// <summary>
        /// In the library each index names a separate split, but here every index gives the same
        /// single split, and its display columns stand for all of them.
        /// </summary>
        public Split Splits(int index) { return m_split; }

        /// <summary>Value of a cell: row of the view, column of the table.</summary>
        public new object this[int row, int col]
        {
            get { return Columns[col].CellValue(row); }
            set { View[row][col] = value; }
        }

        /// <summary>The current row (a row of the view).</summary>
        [Browsable(false)]
        public int Row
        {
            get { return CurrentCell != null ? CurrentCell.RowIndex : 0; }
            set
            {
                if (value < 0 || value >= base.Rows.Count) return;
                int col = CurrentCell != null ? CurrentCell.ColumnIndex : FirstVisibleColumn();
                if (col >= 0) CurrentCell = base.Rows[value].Cells[col];
            }
        }

        [Browsable(false)]
        public int Col
        {
            get { return CurrentCell != null ? CurrentCell.ColumnIndex : 0; }
            set { if (CurrentCell != null && value >= 0 && value < base.Columns.Count && base.Columns[value].Visible) CurrentCell = base.Rows[CurrentCell.RowIndex].Cells[value]; }
        }

        [Browsable(false)]
        public int LeftCol
        {
            get { return FirstDisplayedScrollingColumnIndex < 0 ? 0 : FirstDisplayedScrollingColumnIndex; }
            set { if (value >= 0 && value < base.Columns.Count && base.Columns[value].Visible) FirstDisplayedScrollingColumnIndex = value; }
        }

        public new MultiSelectEnum MultiSelect
        {
            get { return m_multiSelect; }
            set { m_multiSelect = value; base.MultiSelect = value != MultiSelectEnum.None; }
        }

        public int RowHeight
        {
            get { return RowTemplate.Height; }
            set { if (value > 0) RowTemplate.Height = value; }
        }

        public bool AllowUpdate
        {
            get { return !ReadOnly; }
            set { ReadOnly = !value; }
        }

        public bool RecordSelectors
        {
            get { return RowHeadersVisible; }
            set { RowHeadersVisible = value; }
        }

        public int RecordSelectorWidth
        {
            get { return RowHeadersWidth; }
            set { if (value >= 4) RowHeadersWidth = value; }
        }

        public new bool ColumnHeaders
        {
            get { return ColumnHeadersVisible; }
            set { ColumnHeadersVisible = value; }
        }

        public new ScrollBar HScrollBar { get { return base.HorizontalScrollBar; } }
        public new ScrollBar VScrollBar { get { return base.VerticalScrollBar; } }

        public GridFrame Frame { get; private set; }
        public GridLines RowDivider { get; private set; }
        public PrintInfo PrintInfo { get; private set; }
        public PreviewInfo PreviewInfo { get; private set; }
        public List<Image> Images { get; private set; }

        /// <summary>Row of the view shown at the y coordinate, or -1.</summary>
        public int RowContaining(int y)
        {
            HitTestInfo hit = HitTest(Math.Max(1, RowHeadersVisible ? RowHeadersWidth + 1 : 1), y);
            return hit.RowIndex;
        }

        /// <summary>Shows the table's values again.</summary>
        public void Rebind(bool holdFields)
        {
            object source = DataSource;
            if (source == null) return;
            int row = Row;
            DataSource = null;
            DataSource = source;
            ApplyLayout();
            Row = row;
            Invalidate();
        }

        public void Rebind() { Rebind(true); }

        public void RefreshCol(int col) { InvalidateColumn(col); }

        /// <summary>Writes the rows that the grid shows to an Excel XML spreadsheet.</summary>
        public void ExportToExcel(string path)
        {
            using (StreamWriter w = new StreamWriter(path))
            {
                w.WriteLine("<?xml version=\"1.0\"?>");
                w.WriteLine("<Workbook xmlns=\"urn:schemas-microsoft-com:office:spreadsheet\" xmlns:ss=\"urn:schemas-microsoft-com:office:spreadsheet\"><Worksheet ss:Name=\"Sheet1\"><Table>");
                List<int> cols = VisibleColumns();
                w.Write("<Row>");
                foreach (int c in cols) w.Write("<Cell><Data ss:Type=\"String\">" + SecurityElement.Escape(Columns[c].Caption) + "</Data></Cell>");
                w.WriteLine("</Row>");
                for (int r = 0; r < base.Rows.Count; r++)
                {
                    w.Write("<Row>");
                    foreach (int c in cols)
                    {
                        object v = Columns[c].CellValue(r);
                        bool num = v is double || v is int || v is float || v is decimal || v is long;
                        w.Write("<Cell><Data ss:Type=\"" + (num ? "Number" : "String") + "\">" + SecurityElement.Escape(Convert.ToString(v, System.Globalization.CultureInfo.InvariantCulture)) + "</Data></Cell>");
                    }
                    w.WriteLine("</Row>");
                }
                w.WriteLine("</Table></Worksheet></Workbook>");
            }
        }

        internal List<int> VisibleColumns()
        {
            List<int> cols = new List<int>();
            for (int c = 0; c < Columns.Count; c++)
                if (m_split.DisplayColumns[c].Visible) cols.Add(c);
            return cols;
        }

        private int FirstVisibleColumn()
        {
            for (int c = 0; c < base.Columns.Count; c++)
                if (base.Columns[c].Visible) return c;
            return -1;
        }

        /// <summary>Applies the display columns' settings and the sort to the generated columns.</summary>
        internal void ApplyLayout()
        {
            for (int c = 0; c < base.Columns.Count && c < m_split.DisplayColumns.Count; c++)
            {
                C1DisplayColumn d = m_split.DisplayColumns[c];
                base.Columns[c].Visible = d.Visible;
                if (d.WidthSet) base.Columns[c].Width = d.Width;
                base.Columns[c].SortMode = DataGridViewColumnSortMode.NotSortable;
                base.Columns[c].HeaderText = Columns[c].Caption;
            }
            m_selected.Show();
        }

        /// <summary>Another table gets display columns of its own, as the grid makes its columns on binding; Rebind's keep theirs.</summary>
        private void OnDataSourceChanged(object sender, EventArgs e)
        {
            DataView v = View;
            if (v == null || v.Table == m_boundTable) return;
            m_boundTable = v.Table;
            m_split.DisplayColumns.Clear();
            ApplyLayout();
        }

        private void OnCellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
        {
            if (BeforeColEdit == null) return;
            BeforeColEditEventArgs a = new BeforeColEditEventArgs(e.ColumnIndex);
            BeforeColEdit(this, a);
            e.Cancel = a.Cancel;
        }

        private void OnCellFormatting(object sender, DataGridViewCellFormattingEventArgs e)
        {
            if (FetchCellStyle == null || e.RowIndex < 0 || e.ColumnIndex < 0 || e.ColumnIndex >= m_split.DisplayColumns.Count) return;
            if (!m_split.DisplayColumns[e.ColumnIndex].FetchStyle) return;
            FetchCellStyleEventArgs a = new FetchCellStyleEventArgs(e.RowIndex, e.ColumnIndex, new Style { BackColor = e.CellStyle.BackColor, ForeColor = e.CellStyle.ForeColor });
            FetchCellStyle(this, a);
            e.CellStyle.BackColor = a.CellStyle.BackColor;
            e.CellStyle.ForeColor = a.CellStyle.ForeColor;
        }

        private void OnCurrentCellChanged(object sender, EventArgs e)
        {
            if (CurrentCell == null) return;
            if (RowColChange != null) RowColChange(this, new RowColChangeEventArgs(m_lastRow, m_lastCol));
            // SelChange is raised on every move of the current cell to another row, and its Cancel
            // is never read. The library raises it when the user changes the selected rows and
            // lets a handler cancel the change.
            if (CurrentCell.RowIndex != m_lastRow && SelChange != null) SelChange(this, new CancelEventArgs());
            m_lastRow = CurrentCell.RowIndex;
            m_lastCol = CurrentCell.ColumnIndex;
        }

        // Settings of the designer code that the stand-in keeps.
        public bool AllowAddNew { get; set; }
        public bool AllowArrows { get; set; }
        public bool AllowColMove { get; set; }
        public bool AllowColSelect { get; set; }
        public bool AllowDelete { get; set; }
        public bool AllowDrag { get; set; }
        public bool AllowFilter { get; set; }
        public bool AllowHorizontalSplit { get; set; }
        public bool AllowRowSelect { get; set; }
        public bool AllowSort { get; set; }
        public bool AllowUpdateOnBlur { get; set; }
        public bool AllowVerticalSplit { get; set; }
        public bool AlternatingRows { get; set; }
        public string Caption { get; set; }
        public int CaptionHeight { get; set; }
        public int CellTipsDelay { get; set; }
        public int CellTipsWidth { get; set; }
        public C1TrueDBGrid ChildGrid { get; set; }
        public Color CollapseColor { get; set; }
        public bool ColumnFooters { get; set; }
        public int DefColWidth { get; set; }
        public bool EditDropDown { get; set; }
        public bool EmptyRows { get; set; }
        public Color ExpandColor { get; set; }
        public ExposeCellModeEnum ExposeCellMode { get; set; }
        public bool ExtendRightColumn { get; set; }
        public bool FetchRowStyles { get; set; }
        public bool FilterBar { get; set; }
        public FlatModeEnum FlatStyle { get; set; }
        public bool GroupByAreaVisible { get; set; }
        public string GroupByCaption { get; set; }
        public int LinesPerRow { get; set; }
        public MarqueeEnum MarqueeStyle { get; set; }
        public Image PictureAddnewRow { get; set; }
        public Image PictureCurrentRow { get; set; }
        public Image PictureFilterBar { get; set; }
        public Image PictureFooterRow { get; set; }
        public Image PictureHeaderRow { get; set; }
        public Image PictureModifiedRow { get; set; }
        public Image PictureStandardRow { get; set; }
        public string PropBag { get; set; }
        public Color RowSubDividerColor { get; set; }
        public bool ScrollTips { get; set; }
        public bool ScrollTrack { get; set; }
        public bool SpringMode { get; set; }
        public bool TabAcrossSplits { get; set; }
        public int ViewCaptionWidth { get; set; }
        public int ViewColumnWidth { get; set; }
        public bool WrapCellPointer { get; set; }
    }
}
