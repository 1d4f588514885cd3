/*
 * Ui shows controls on a form of fixed size and fakes mouse and keyboard input by calling
 * protected On... handlers through reflection. It turns offsets within a cell into panel pixels
 * with the grid's document-to-control transform. TestGrid builds a fixed 7-by-5 grid whose cell
 * values follow from the row number, so tests can predict content. ComboCellBehavior gives the
 * Kind column its combo editor. Host comes first, because input and layout need a shown form.
 */
using System;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;
using ComCtrlsNet;
using ComCtrlsNet.GridControlInternals;

namespace ComCtrlsNet.Tests
{
    /// <summary>
    /// Shows controls on a form and feeds them input the way the window system does, by calling
    /// their protected On... handlers.
    /// </summary>
    internal static class Ui
    {
        public static Form Host(params Control[] controls)
        {
            // Showing the form and pumping messages creates handles and finishes layout before the
            // caller drives the controls. The caller owns and disposes the returned form.
            Form form = new Form();
            form.ClientSize = new Size(800, 500);
            form.StartPosition = FormStartPosition.Manual;
            form.Controls.AddRange(controls);
            form.Show();
            Application.DoEvents();
            return form;
        }

        public static void Raise(Control target, string handler, EventArgs e)
        {
            // The search covers public and non-public instance methods and matches the name and
            // e's exact runtime type, so the handler must declare that parameter type.
            MethodInfo m = target.GetType().GetMethod(handler, BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public,
                null, new Type[] { e.GetType() }, null);
            m.Invoke(target, new object[] { e });
        }

        /// <summary>
        /// The panel point of a document point of the grid.
        /// </summary>
        public static Point PanelPoint(GridControl grid, GridPanel panel, PointF docPoint)
        {
            // The document point is mapped through the panel's scroll position and the grid's
            // zoom, then rounded to the nearest pixel.
            PointF p = Transformations.TransformPoint(Transformations.GetDocumentToControlMatrix(panel.GetScrollPosition(), grid.Zoom), docPoint);
            return Point.Round(p);
        }

        /// <summary>
        /// Presses the left button at (dx, dy) inside a cell, moves by (mx, my) and releases.
        /// </summary>
        public static void Drag(GridControl grid, Position cell, float dx, float dy, float mx, float my)
        {
            GridPanel panel = grid.PanelFromPosition(cell);
            RectangleF r = grid.Cells.CellRectangle(cell);
            // dx and dy are measured from the cell rectangle's top-left in document units, before
            // zoom is applied.
            Point down = PanelPoint(grid, panel, new PointF(r.Left + dx, r.Top + dy));
            // The move is cut to whole pixels toward zero: mx 2.9 moves 2 pixels, and mx -2.9
            // moves -2.
            Point up = new Point(down.X + (int)mx, down.Y + (int)my);
            Raise(panel, "OnMouseDown", new MouseEventArgs(MouseButtons.Left, 1, down.X, down.Y, 0));
            // The two moves, to the midpoint and then to the end, are sent only when there is
            // movement. A click goes from down to up at one point. Down and up carry a click count
            // of 1, and moves carry 0.
            if (mx != 0 || my != 0)
            {
                Raise(panel, "OnMouseMove", new MouseEventArgs(MouseButtons.Left, 0, (down.X + up.X) / 2, (down.Y + up.Y) / 2, 0));
                Raise(panel, "OnMouseMove", new MouseEventArgs(MouseButtons.Left, 0, up.X, up.Y, 0));
            }
            Raise(panel, "OnMouseUp", new MouseEventArgs(MouseButtons.Left, 1, up.X, up.Y, 0));
        }

        public static void Click(GridControl grid, Position cell, float dx, float dy)
        {
            Drag(grid, cell, dx, dy, 0, 0);
        }

        public static void KeyPress(GridControl grid, char c)
        {
            // Key input goes to the panel that holds the current cell, so a current cell must be
            // set.
            Raise(grid.PanelFromPosition(grid.CurrentCellPos.GetPosition()), "OnKeyPress", new KeyPressEventArgs(c));
        }

        public static void KeyDown(GridControl grid, Keys key)
        {
            Raise(grid.PanelFromPosition(grid.CurrentCellPos.GetPosition()), "OnKeyDown", new KeyEventArgs(key));
        }
    }

    /// <summary>
    /// A cell behaviour that edits in a combo box of fixed choices, as a grid's user sets it.
    /// </summary>
    internal class ComboCellBehavior : CellBaseBehavior
    {
        private readonly string[] _choices;

        public ComboCellBehavior(ICell cell, string[] choices) : base(cell)
        {
            _choices = choices;
        }

        /// <summary>
        /// A new editor is built each time editing starts and filled from the shared choices array.
        /// It is stored in _cellEditor before the base handler runs.
        /// </summary>
        public override void OnStartEditing(GridPanel ownerControl, CellEditInitArgs e)
        {
            CellComboEditor editor = new CellComboEditor();
            editor.Items.AddRange(_choices);
            _cellEditor = editor;
            base.OnStartEditing(ownerControl, e);
        }
    }

    /// <summary>
    /// The grid of the tests: a header row with a sortable "Item" column, a row header column, and
    /// rows of tree items, kinds (combo), done flags (check box) and notes (text).
    /// </summary>
    internal class TestGrid : GridControl
    {
        /// <summary>
        /// Items and Levels run in parallel: entry r-1 gives the text and tree level of row r.
        /// </summary>
        public static readonly string[] Items = { "item10", "item2", "station", "item1", "item3", "queue" };
        public static readonly int[] Levels = { 0, 1, 1, 0, 1, 1 };

        public TestGrid()
        {
            // Five columns 30, 150, 100, 60 and 100 wide, and seven 20-pixel rows: one header and
            // one per item. The first row and column are fixed, and every cell is set between
            // BeginUpdate and EndUpdate(true).
            Size = new Size(600, 300);
            BeginUpdate();
            Columns.Add(new ColumnInfoBase(30), 1);
            Columns.Add(new ColumnInfoBase(150), 1);
            Columns.Add(new ColumnInfoBase(100), 1);
            Columns.Add(new ColumnInfoBase(60), 1);
            Columns.Add(new ColumnInfoBase(100), 1);
            Rows.Add(new RowInfoBase(20), Items.Length + 1);
            Rows.FixedCount = 1;
            Columns.FixedCount = 1;
            Cells[0, 0] = new CellTopHeaderBase("");
            Cells[0, 1] = new CellTopHeaderBase("Item");
            Cells[0, 1].CellBehavior = new CellTopHeaderSortBehavior(Cells[0, 1]);
            Cells[0, 2] = new CellTopHeaderBase("Kind");
            Cells[0, 3] = new CellTopHeaderBase("Done");
            Cells[0, 4] = new CellTopHeaderBase("Note");
            for (int r = 1; r <= Items.Length; r++)
            {
                Cells[r, 0] = new CellLeftHeaderBase();
                Cells[r, 1] = new CellHierarchical(Items[r - 1], Levels[r - 1]);
                // Odd rows get "Delay" and even rows "Process". The done flag is true only where r
                // is a multiple of 3, that is, rows 3 and 6.
                CellBase kind = new CellBase(r % 2 == 0 ? "Process" : "Delay");
                kind.CellBehavior = new ComboCellBehavior(kind, new string[] { "Process", "Delay", "Decide" });
                Cells[r, 2] = kind;
                CellBase done = new CellBase(r % 3 == 0);
                done.CellDraw = new CellCheckBoxDraw(done);
                done.CellBehavior = new CellCheckBoxBehavior(done);
                Cells[r, 3] = done;
                Cells[r, 4] = new CellBase("note" + r);
            }
            EndUpdate(true);
        }

        public void Send(ref Message m)
        {
            // Passes a raw window message to the protected WndProc.
            WndProc(ref m);
        }

        public string[] Column(int c)
        {
            // Reads rows 1 to Count-1 and skips the header, so result[0] is row 1.
            string[] result = new string[Rows.Count - 1];
            for (int r = 1; r < Rows.Count; r++)
                result[r - 1] = Cells[r, c].Text;
            return result;
        }
    }
}
