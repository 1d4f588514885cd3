/*
 * xUnit facts for the grid control. Each fact builds a TestGrid, hosts it with Ui.Host, and drives
 * it with raw window messages, simulated keys, clicks and drags. It then checks cell values,
 * positions, selections and layout. TestGrid supplies the fixed content that the expected texts
 * and sizes come from. Messages with raw ids go through grid.Send and their Result is read back;
 * text replies are written into a string buffer in unmanaged memory.
 */
using System;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using ComCtrlsNet;
using ComCtrlsNet.GridControlInternals;
using Xunit;

namespace ComCtrlsNet.Tests
{
    /// <summary>
    /// Each fact builds its own TestGrid, so the facts share no state.
    /// </summary>
    public class GridTests
    {
        [Fact]
        public void Grid_shows_cells_in_panels_and_answers_its_window_messages()
        {
            TestGrid grid = new TestGrid();
            using (Form form = Ui.Host(grid))
            {
                // The document size and fixed header area come from TestGrid's setup, and the
                // pixel positions below depend on them.
                Assert.Equal(new Size(440, 140), grid.Cells.DocumentSize);
                Assert.Equal(new Size(30, 20), grid.Cells.FixedAreaSize);
                Assert.True(grid.PanelFromPosition(new Position(0, 1)).Visible);
                // Point 200,45 in document coordinates falls in row 2, column 2.
                Assert.Equal(new Position(2, 2), grid.Cells.PositionByPoint(new PointF(200, 45)));

                Message m = Message.Create(grid.Handle, 4951, IntPtr.Zero, IntPtr.Zero); // WM_GETROWCOUNT
                grid.Send(ref m);
                // The grid reports 7 rows: header row 0 and six data rows.
                Assert.Equal(7, m.Result.ToInt32());

                // The grid needs a buffer it can write the text into, so a STRINGBUFFER250 is
                // marshalled to unmanaged memory and freed in finally even if an assertion throws.
                IntPtr buffer = Marshal.AllocHGlobal(Marshal.SizeOf(typeof(STRINGBUFFER250)));
                try
                {
                    Marshal.StructureToPtr(new STRINGBUFFER250 { SzText = "" }, buffer, false);
                    // PositionToInt turns the position into the single integer that wParam
                    // carries.
                    m = Message.Create(grid.Handle, 4947, new IntPtr(GridControl.PositionToInt(new Position(2, 1))), buffer); // WM_GETCELLTEXT
                    grid.Send(ref m);
                    // A result of 1 reports success, and the text is read back by unmarshalling
                    // the buffer.
                    Assert.Equal(1, m.Result.ToInt32());
                    Assert.Equal("item2", ((STRINGBUFFER250)Marshal.PtrToStructure(buffer, typeof(STRINGBUFFER250))).SzText);
                }
                finally
                {
                    Marshal.FreeHGlobal(buffer);
                }

                m = Message.Create(grid.Handle, 4994, new IntPtr(GridControl.PositionToInt(new Position(3, 4))), IntPtr.Zero); // WM_SETCURRENTPOSITION
                grid.Send(ref m);
                Assert.Equal(1, m.Result.ToInt32());
                Assert.Equal(new Position(3, 4), grid.CurrentCellPos.GetPosition());

                // At 200 % a click lands on the cell under the zoomed point.
                grid.Zoom = 200;
                Ui.Click(grid, new Position(5, 2), 10, 5);
                Assert.Equal(new Position(5, 2), grid.CurrentCellPos.GetPosition());
                // Zoom is reset so the later pixel checks run at 100 %.
                grid.Zoom = 100;

                // Scrolling brings a far row into view.
                grid.Rows.Add(new RowInfoBase(20), 40);
                // After forty rows are added, row 45 exists; EnsureVisible returns true and
                // scrolls down to it.
                Assert.True(grid.EnsureVisible(new Position(45, 4)));
                Assert.True(grid.ScrollPosition.Y > 0);
                // The cell's rectangle is rounded out to whole pixels before the visibility check.
                Assert.True(grid.IsRectVisible(Rectangle.Ceiling(grid.Cells.CellRectangle(new Position(45, 4))), true));
            }
        }

        [Fact]
        public void Grid_edits_text_combo_and_check_box_cells()
        {
            TestGrid grid = new TestGrid();
            using (Form form = Ui.Host(grid))
            {
                int afterEdits = 0;
                // Counts committed edits; the Escape below is expected not to add to it.
                grid.AfterCellValueEdit += delegate { afterEdits++; };

                // Typing on a text cell opens its editor with the key; Enter writes the text.
                grid.CurrentCellPos.SetPosition(new Position(2, 4));
                // A typed character starts editing on the current cell.
                Ui.KeyPress(grid, 'q');
                ICellEditor[] editors = grid.GetCellEditors();
                Assert.Single(editors);
                Assert.IsType<CellStringEditor>(editors[0]);
                ((Control)editors[0]).Text = "quick";
                // Enter commits the editor's text, and the editor is gone afterwards.
                Assert.True(grid.StopEdit(editors[0], new KeyEventArgs(Keys.Enter)));
                Assert.Equal("quick", grid.Cells[2, 4].Value);
                Assert.Empty(grid.GetCellEditors());

                // A combo cell picks the first choice that starts with the typed key.
                grid.CurrentCellPos.SetPosition(new Position(2, 2));
                // Typing D opens the combo editor on Delay, the first choice starting with D.
                Ui.KeyPress(grid, 'D');
                editors = grid.GetCellEditors();
                Assert.IsType<CellComboEditor>(editors[0]);
                Assert.True(grid.StopEdit(editors[0], new KeyEventArgs(Keys.Enter)));
                Assert.Equal("Delay", grid.Cells[2, 2].Value);

                // Escape leaves the value as it was.
                Ui.KeyPress(grid, 'P');
                // P would pick another choice, but Escape throws it away.
                editors = grid.GetCellEditors();
                Assert.True(grid.StopEdit(editors[0], new KeyEventArgs(Keys.Escape)));
                Assert.Equal("Delay", grid.Cells[2, 2].Value);
                // Only the two Enter commits were counted.
                Assert.Equal(2, afterEdits);

                // Space and a click in the box toggle a check box cell.
                grid.CurrentCellPos.SetPosition(new Position(1, 3));
                // Space on the check box cell sets its value to true.
                Ui.KeyDown(grid, Keys.Space);
                Assert.Equal(true, grid.Cells[1, 3].Value);
                // CheckBoxRect comes from the cell's draw object, and the click offset of 3 lands
                // inside it.
                Rectangle box = ((CellCheckBoxDraw)grid.Cells[1, 3].CellDraw).CheckBoxRect;
                Assert.False(box.IsEmpty);
                Ui.Click(grid, new Position(1, 3), box.X + 3, box.Y + 3);
                // A click inside the box toggles the value back to false.
                Assert.Equal(false, grid.Cells[1, 3].Value);
            }
        }

        [Fact]
        public void Grid_opens_the_combo_editor_on_a_cleared_cell()
        {
            TestGrid grid = new TestGrid();
            using (Form form = Ui.Host(grid))
            {
                // Delete clears the combo cell, then F2 opens its editor, which shows Process
                // rather than empty text.
                grid.CurrentCellPos.SetPosition(new Position(2, 2));
                Ui.KeyDown(grid, Keys.Delete);
                Ui.KeyDown(grid, Keys.F2);
                Assert.Equal("Process", ((Control)grid.GetCellEditors()[0]).Text);
            }
        }

        [Fact]
        public void Grid_extends_a_selection_sideways_from_a_hidden_last_row()
        {
            TestGrid grid = new TestGrid();
            using (Form form = Ui.Host(grid))
            {
                // The last row is hidden while the selection reaches down to it.
                grid.Rows[6].Hidden = true;
                grid.CurrentCellPos.SetPosition(new Position(1, 2));
                grid.Selections.Add(new GridControlInternals.Range(new Position(1, 2), new Position(6, 3)));
                // The key is sent on a pool thread and must finish within five seconds, so a hang
                // fails the fact instead of blocking the run.
                Assert.True(System.Threading.Tasks.Task.Run(() => Ui.KeyDown(grid, Keys.Shift | Keys.Right)).Wait(5000));
            }
        }

        [Fact]
        public void Grid_selects_ranges_and_copies_them_as_tab_separated_text()
        {
            TestGrid grid = new TestGrid();
            using (Form form = Ui.Host(grid))
            {
                // Shift+Down twice from the current cell selects three rows of one column.
                grid.CurrentCellPos.SetPosition(new Position(1, 4));
                // Each Shift+Down grows the same range by one row, so one range spans rows 1 to 3.
                Ui.KeyDown(grid, Keys.Shift | Keys.Down);
                Ui.KeyDown(grid, Keys.Shift | Keys.Down);
                Assert.Single(grid.Selections);
                Assert.Equal("[1,4:3,4]", grid.Selections[0].ToString(false, true));

                grid.Selections.Clear();
                // The corners are given as 3,2 and 1,4, and Contains still treats the range as
                // rows 1-3, columns 2-4.
                grid.Selections.Add(new GridControlInternals.Range(new Position(3, 2), new Position(1, 4)));
                // Column 3 stays inside the range but is left out of the copied text, which holds
                // only columns 2 and 4.
                grid.Columns[3].Hidden = true;
                Assert.True(grid.Selections.Contains(new Position(2, 3)));
                Assert.False(grid.Selections.Contains(new Position(4, 3)));
                string text = (string)grid.Selections.GetClipboardData(typeof(string));
                // Each cell is quoted, cells are joined by tabs and rows by Environment.NewLine,
                // with no trailing line break.
                Assert.Equal("\"Delay\"\t\"note1\"" + Environment.NewLine + "\"Process\"\t\"note2\"" + Environment.NewLine + "\"Delay\"\t\"note3\"", text);
                // Asking for int instead of string gives null.
                Assert.Null(grid.Selections.GetClipboardData(typeof(int)));
            }
        }

        [Fact]
        public void Grid_sorts_by_a_header_click_in_natural_order_and_toggles_direction()
        {
            TestGrid grid = new TestGrid();
            using (Form form = Ui.Host(grid))
            {
                // A click on header row 0 of column 1 sorts that column ascending.
                Ui.Click(grid, new Position(0, 1), 10, 10);
                // In natural order item10 comes after item3, where plain string order would put it
                // right after item1.
                Assert.Equal(new[] { "item1", "item2", "item3", "item10", "queue", "station" }, grid.Column(1));
                Assert.Equal(SortingFlags.Ascending, grid.Columns[1].SortingFlags);
                // The other cells of a row move with it.
                Assert.Equal("note4", grid.Cells[1, 4].Text);

                // A second click on the same header reverses the order.
                Ui.Click(grid, new Position(0, 1), 10, 10);
                Assert.Equal(new[] { "station", "queue", "item10", "item3", "item2", "item1" }, grid.Column(1));
                Assert.Equal(SortingFlags.Descending, grid.Columns[1].SortingFlags);
            }
        }

        [Fact]
        public void Grid_resizes_a_column_and_reorders_columns_by_dragging_headers()
        {
            TestGrid grid = new TestGrid();
            using (Form form = Ui.Host(grid))
            {
                // A drag from the right edge of the "Kind" header widens the column.
                Ui.Drag(grid, new Position(0, 2), 98, 10, 40, 0);
                // The 40-pixel drag leaves the column 140 wide, and the next column's Left moves
                // with it.
                Assert.Equal(140f, grid.Columns[2].Width, 0);
                Assert.Equal(grid.Columns[2].Left + 140f, grid.Columns[3].Left, 0);

                // A click selects the "Note" column; dragging the selected header to the left half
                // of "Kind" puts it before that column.
                IColumnInfo note = grid.Columns[4];
                // A header click selects the whole column, so a data cell in it counts as
                // selected.
                Ui.Click(grid, new Position(0, 4), 50, 10);
                Assert.True(grid.Selections.Contains(new Position(3, 4)));
                // The drag distance runs from the grab point on Note's header to 10 pixels into
                // Kind, so the drop lands in Kind's left half.
                float from = grid.Columns[4].Left + 50, to = grid.Columns[2].Left + 10;
                Ui.Drag(grid, new Position(0, 4), 50, 10, to - from, 0);
                // The same column object now sits at index 2, and its cells move with it, so Kind
                // shifts to column 3.
                Assert.Same(note, grid.Columns[2]);
                Assert.Equal("Note", grid.Cells[0, 2].Text);
                Assert.Equal("note1", grid.Cells[1, 2].Text);
                Assert.Equal("Kind", grid.Cells[0, 3].Text);
            }
        }

        [Fact]
        public void Grid_tree_rows_collapse_and_expand_with_their_sign()
        {
            TestGrid grid = new TestGrid();
            using (Form form = Ui.Host(grid))
            {
                // Cell 1,1 is a tree parent of rows 2 and 3, while cell 2,1 is a leaf.
                CellHierarchical root = (CellHierarchical)grid.Cells[1, 1];
                Assert.True(root.HasSubitems);
                Assert.False(((CellHierarchical)grid.Cells[2, 1]).HasSubitems);

                root.Collapse();
                // Collapse hides the child rows but not row 4, the next row after them.
                Assert.True(grid.Rows[2].Hidden && grid.Rows[3].Hidden);
                Assert.False(grid.Rows[4].Hidden);
                // With rows 2 and 3 hidden, row 4 starts 20 below row 1.
                Assert.Equal(20f, grid.Rows[4].Top - grid.Rows[1].Top, 0);

                // The form is repainted and its messages handled before the sign's rectangle is
                // read from the cell's draw object.
                form.Refresh();
                Application.DoEvents();
                RectangleF sign = ((CellHierarchicalDraw)root.CellDraw).ExpandSignRect;
                Assert.False(sign.IsEmpty);
                // A click inside the sign expands the node again.
                Ui.Click(grid, new Position(1, 1), sign.X + 3, sign.Y + 3);
                Assert.True(root.Expanded);
                Assert.False(grid.Rows[2].Hidden || grid.Rows[3].Hidden);
                // A child row's cell points back to its parent through AncestorCell.
                Assert.Same(root, ((ICellHierarchical)grid.Cells[3, 1]).AncestorCell);
            }
        }

        [Fact]
        public void Grid_builds_a_context_menu_for_the_cell_under_the_mouse()
        {
            TestGrid grid = new TestGrid();
            using (Form form = Ui.Host(grid))
            {
                ContextMenuEx menu = null;
                grid.ContextMenuPopup += delegate (object sender, ContextMenuPopupEventArgs e) { menu = e.ContextMenu; };
                // The selection covers rows 1-2 of column 4, which holds the cell the right click
                // hits.
                grid.Selections.Add(new GridControlInternals.Range(new Position(1, 4), new Position(2, 4)));
                GridPanel panel = grid.PanelFromPosition(new Position(2, 4));
                // Ui.PanelPoint turns a document point 5 pixels inside cell 2,4 into the panel's
                // own coordinates.
                Point p = Ui.PanelPoint(grid, panel, new PointF(grid.Columns[4].Left + 5, grid.Rows[2].Top + 5));
                // Down and up are raised directly on the panel, and the popup event hands the
                // built menu to the handler.
                Ui.Raise(panel, "OnMouseDown", new MouseEventArgs(MouseButtons.Right, 1, p.X, p.Y, 0));
                Ui.Raise(panel, "OnMouseUp", new MouseEventArgs(MouseButtons.Right, 1, p.X, p.Y, 0));
                Assert.NotNull(menu);
                // Menu items are found by name; the menu holds both the copy item and the
                // row-height item.
                Assert.True(menu.MenuItems.Contains("miCopy"));
                Assert.True(menu.MenuItems.Contains("miBestRowHeight"));
                Assert.NotNull(menu.Strip);

                // The row's "Remove row" command removes the row under the mouse.
                int rows = grid.Rows.Count;
                // The row command is found by its text, and clicking it removes row 2, the row
                // under the mouse.
                foreach (MenuItemEx item in menu.MenuItems)
                    if (item.Text == "RowInfo: Remove row")
                        item.PerformClick();
                Assert.Equal(rows - 1, grid.Rows.Count);
                // Row 3's note3 moves up into row 2.
                Assert.Equal("note3", grid.Cells[2, 4].Text);
                // The strip is closed before the form is disposed.
                menu.Strip.Close();
            }
        }
    }
}
