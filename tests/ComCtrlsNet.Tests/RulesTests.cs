/*
 * Checks ComCtrlsNet rules by their visible results: CSV parsing and writing in ConvertCsv,
 * natural string order in StringComparerEx, how grid selections overlap, are copied and shrink
 * when a column is removed, sorting rows by several columns, and wizard navigation when a page is
 * skipped. Each grid test builds a TestGrid and shows it with Ui.Host before driving it, so the
 * grid has a window and layout first. Each form is disposed when its using block ends.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using ComCtrlsNet;
using ComCtrlsNet.GridControlInternals;
using Xunit;
using GridRange = ComCtrlsNet.GridControlInternals.Range;

namespace ComCtrlsNet.Tests
{
    public class RulesTests
    {
        [Fact]
        public void Csv_keeps_qualified_separators_and_pads_short_rows()
        {
            // The text has four lines with "||" fields and CRLF breaks: a header, a row whose
            // quoted field holds the separator, a blank line, and a row with a quoted line break.
            // The trailing CRLF adds no row in either parse below.
            string text = "id||name\r\n1||\"Smith||Jones\"\r\n\r\n2||\"two\r\nlines\"||x\r\n";
            // With true and "-", the blank line is dropped, which leaves 3 rows. The widest row,
            // with 3 fields, sets the column count, and shorter rows are padded with "-".
            string[,] rows = ConvertCsv.CSVToArray(text, "||", "\r\n", '"', true, "-");
            Assert.Equal(3, rows.GetLength(0));
            Assert.Equal(3, rows.GetLength(1));
            Assert.Equal("Smith||Jones", rows[1, 1]);
            Assert.Equal("-", rows[1, 2]);
            // The quoted CRLF stays inside the field and does not start a new row.
            Assert.Equal("two\r\nlines", rows[2, 1]);

            // Without the last two arguments the blank line is kept as row 2, and its cells stay
            // null, as padded cells do here.
            string[,] kept = ConvertCsv.CSVToArray(text, "||", "\r\n", '"');
            Assert.Equal(4, kept.GetLength(0));
            Assert.Null(kept[2, 0]);

            // Column-major arrays are written column by column; a field holding the delimiter
            // is qualified.
            string[,] byColumn = { { "a", "b" }, { "c,d", "e" } };
            // With false, the first index is the column, so line one joins [0,0] and [1,0]. "c,d"
            // is quoted because it contains ",".
            Assert.Equal("a,\"c,d\"\nb,e", ConvertCsv.ArrayToCsv(byColumn, ",", "\n", '"', false));
            // Empty input gives an array with no elements.
            Assert.Equal(0, ConvertCsv.CSVToArray("", ",", "\n", '"').Length);
        }

        [Fact]
        public void Csv_round_trip_keeps_line_breaks_and_empty_last_fields()
        {
            // The fields test qualifying: an embedded "\n", a lone ",", and empty fields at the
            // end of a row.
            string[,] table = { { "two\nlines", "x", "" }, { ",", "", "" } };
            string csv = ConvertCsv.ArrayToCsv(table, ",", "\n", '"', true);
            // Comparing the whole array shows that the trailing empty fields come back as "" and
            // are not dropped or turned into null.
            Assert.Equal(table, ConvertCsv.CSVToArray(csv, ",", "\n", '"', true, null));
        }

        [Fact]
        public void Natural_comparison_orders_numbers_by_value_and_ignores_case()
        {
            // Runs of digits compare by value. "a05b" and "a5c" tie on 5, so "b" before "c"
            // decides. "Item2" and "item02x" tie on 2, and the shorter string comes first. Null
            // sorts after every string.
            string[] names = { "item10", "Item2", "item1", null, "a05b", "a5c", "item02x" };
            string[] ascending = (string[])names.Clone();
            Array.Sort(ascending, new StringComparerEx());
            Assert.Equal(new[] { "a05b", "a5c", "item1", "Item2", "item02x", "item10", null }, ascending);
            string[] descending = (string[])names.Clone();
            Array.Sort(descending, new StringComparerEx(false));
            // The descending comparer gives the exact reverse, with null first.
            Assert.Equal(new string[] { null, "item10", "item02x", "Item2", "item1", "a5c", "a05b" }, descending);
            // Here case and leading zeros are both ignored, so 7 and 007 are equal.
            Assert.Equal(0, StringComparerEx.CompareText("ITEM7", "item007", true, false));
            // With the last argument true, case counts and "Item7" sorts before "item7".
            Assert.True(StringComparerEx.CompareText("Item7", "item7", true, true) < 0);
            // With the third argument false, the result is negative even though 10 is greater than
            // 9 by value.
            Assert.True(StringComparerEx.CompareText("item10", "item9", false, false) < 0);
        }

        [Fact]
        public void Overlapping_selections_are_cut_back_and_only_the_first_is_copied()
        {
            TestGrid grid = new TestGrid();
            using (Form form = Ui.Host(grid))
            {
                // A range is given by two corner cells and printed as top-left:bottom-right.
                // (5,4,1,4) becomes rows 1-5 of column 4, which shares column 4 with the first
                // range.
                grid.Selections.Add(new GridRange(1, 2, 3, 4));
                grid.Selections.Add(new GridRange(2, 2, 2, 3));     // inside the first: dropped
                grid.Selections.Add(new GridRange(5, 4, 1, 4));     // overlaps the first's last column
                grid.Selections.RemoveOverlays();
                // The earlier range gives up the shared cells.
                Assert.Equal("[1,2:3,3],[1,4:5,4]", grid.Selections.ToString(false, true));

                grid.Rows[2].Hidden = true;
                // Only the first selection, rows 1-3 by columns 2-3, is copied, and hidden row 2
                // is skipped. Row 1 is odd, so "Delay", and 1 is no multiple of 3, so "False". Row
                // 3 gives "Delay" and "True". Fields are quoted and tab-separated.
                Assert.Equal("\"Delay\"\t\"False\"" + Environment.NewLine + "\"Delay\"\t\"True\"",
                    grid.Selections.GetClipboardData(typeof(string)));

                // Selecting rows and columns spans the whole grid the other way.
                grid.Selections.Clear();
                // Columns 2-3 are selected over all seven rows, 0 to 6, the header included.
                grid.Cells.SelectColumns(2, 3, 0);
                grid.Cells.SelectRows(4, 4, 1);
                Assert.Equal("[0,2:6,3],[4,0:4,4]", grid.Selections.ToString(false, false));
                Assert.True(grid.Selections.Contains(new Position(6, 3)));
                // (5,4) is in neither range: the row selection holds only row 4, and the column
                // selection ends at column 3.
                Assert.False(grid.Selections.Contains(new Position(5, 4)));

                // Removing a column that the selections span narrows each of them, the first too.
                grid.Cells.Columns.RemoveAt(3, 1);
                // Removing column 3 shrinks [0,2:6,3] to column 2 alone, and the second range now
                // ends at column 3 instead of 4.
                Assert.Equal("[0,2:6,2],[4,0:4,3]", grid.Selections.ToString(false, false));
            }
        }

        [Fact]
        public void Rows_sort_by_several_columns_and_keep_fixed_rows()
        {
            TestGrid grid = new TestGrid();
            using (Form form = Ui.Host(grid))
            {
                // Rows 1 to 6 are sorted by column 2 ascending, then by column 1 descending. Fixed
                // row 0 is outside the range.
                grid.Rows.Sort(1, grid.Rows.Count - 1, new[] { 2, 1 }, new[] { true, false });
                Assert.Equal("Item", grid.Cells[0, 1].Text);
                Assert.Equal(new[] { "Delay", "Delay", "Delay", "Process", "Process", "Process" }, grid.Column(2));
                // Delay rows were 1, 3 and 5 and Process rows were 2, 4 and 6. Within each kind,
                // names run in descending natural order, so "station" comes before "item10", and
                // "item10" before "item3" because 10 > 3.
                Assert.Equal(new[] { "station", "item10", "item3", "queue", "item2", "item1" }, grid.Column(1));
                // Priorities follow the order of the keys. A column that is not a key keeps
                // SortingFlags.None.
                Assert.Equal(1, grid.Columns[2].SortingPriority);
                Assert.Equal(2, grid.Columns[1].SortingPriority);
                Assert.Equal(SortingFlags.Descending, grid.Columns[1].SortingFlags);
                Assert.Equal(SortingFlags.None, grid.Columns[4].SortingFlags);
                // Each row kept its cells: "station" was row 3, with note3.
                Assert.Equal("note3", grid.Cells[1, 4].Text);
                // After the rows move, consecutive row tops are still 20 apart, the height every
                // row was added with.
                Assert.Equal(20f, grid.Rows[2].Top - grid.Rows[1].Top, 0);
            }
        }

        [Fact]
        public void Wizard_without_finish_button_finishes_from_the_last_page_it_reaches()
        {
            using (Form form = new Form())
            {
                // The form title, asserted below, joins WizardCaption with the current page's
                // text.
                WizardControl wizard = new WizardControl { Dock = DockStyle.Fill, WizardCaption = "Setup" };
                Button back = new Button(), next = new Button();
                form.Controls.AddRange(new Control[] { wizard, back, next });
                wizard.BackButton = back;
                wizard.NextButton = next;
                ControlsTests.TestNavigator[] navs = new ControlsTests.TestNavigator[3];
                for (int i = 0; i < 3; i++)
                {
                    WizardPage page = new WizardPage { Text = "P" + i };
                    wizard.Controls.Add(page);
                    // Each page gets a navigator that counts its saves. Only the third page is
                    // marked SkipIt.
                    navs[i] = new ControlsTests.TestNavigator(wizard, page) { SkipIt = i == 2 };
                }
                form.Show();
                // The form is shown and messages are pumped so the wizard opens its first page
                // before any click.
                Application.DoEvents();

                Assert.Equal("Setup - P0", form.Text);
                // Back on the first page leaves the wizard on that page.
                back.PerformClick();
                Assert.Equal("P0", wizard.CurrentPage.Text);
                Assert.Equal("Next >", next.Text);

                // The skipped last page makes P1 the last one: Next turns into Finish.
                next.PerformClick();
                Assert.True(((WizardPage)wizard.WizardPages[1]).IsLastPage);
                Assert.Equal("Finish", next.Text);
                Assert.True(next.Enabled && back.Enabled);
                next.PerformClick();
                // Finishing from P1 saved P0 and P1 once each. The skipped P2 was never saved.
                Assert.Equal(new[] { 1, 1, 0 }, navs.Select(n => n.Saves));
                Assert.True(form.IsDisposed || !form.Visible);
            }
        }
    }
}
