/*
 * xUnit facts drive the library's WinForms controls through their public members and a few raised
 * events. Each fact builds a control, places it on a form from Ui.Host inside a using block, then
 * asserts on its state after each step. Some steps call Application.DoEvents so that queued window
 * messages are handled before the assertions read the result. Nested subclasses at the end
 * (TestNavigator, NSButtonProbe, CountingHook, DrawingListView) override protected hooks to count
 * calls or to expose protected state for the facts to check.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ComCtrlsNet;
using ComCtrlsNet.MenuCollections;
using Xunit;

namespace ComCtrlsNet.Tests
{
    /// <summary>
    /// Each fact builds its own controls, so the facts share no state.
    /// </summary>
    public class ControlsTests
    {
        [Fact]
        public void Tab_control_adds_switches_swaps_and_closes_tabs()
        {
            TabControlCore tabs = new TabControlCore();
            tabs.Size = new Size(400, 24);
            using (Form form = Ui.Host(tabs))
            {
                List<string> changes = new List<string>();
                // Each change is logged as "old>new", so the first add reads -1>0, meaning no tab
                // was active before it.
                tabs.SelectedTabItemChanged += (oldIndex, newIndex) => changes.Add(oldIndex + ">" + newIndex);
                // The handler removes the tab itself; the close button further down relies on this
                // to make a tab actually go away.
                tabs.TabItemRemoved += index => tabs.removeTabItem(index);
                tabs.addTabItem(null, "Model");
                tabs.addTabItem(null, "Results");
                tabs.addTabItem(null, "Log");
                // Each add makes the new tab active, so the log grows by one entry per add.
                Assert.Equal(new[] { "-1>0", "0>1", "1>2" }, changes);
                Assert.Equal(2, tabs.ActiveTabItem);
                Assert.True(((TabControlCoreItem)tabs.TabItems[2]).Active);
                // Right is exclusive, so Left > Right - 1 means the second tab starts at or after
                // the first one's right edge.
                Assert.True(tabs.TabItems[1].Left > tabs.TabItems[0].Right - 1);

                tabs.ActiveTabItem = 0;
                Assert.False(((TabControlCoreItem)tabs.TabItems[2]).Active);
                // "Model" is active at index 0; the swap moves it to index 2, and the active index
                // follows the tab.
                tabs.swapTabItems(0, 2);
                Assert.Equal(new[] { "Log", "Results", "Model" }, tabs.TabItems.Cast<Control>().Select(c => c.Text));
                Assert.Equal(2, tabs.ActiveTabItem);

                // The close button of the strip closes the active tab.
                Button close = tabs.Controls.Cast<Control>().SelectMany(p => p.Controls.Cast<Control>()).SelectMany(p => p.Controls.Cast<Control>())
                    .OfType<Button>().Single(b => b.Location.X == 46);
                // The button is found two levels down the child tree by its X of 46; Single fails
                // if none or several match.
                Assert.True(close.Enabled);
                // Ui.Raise is given the name of the protected OnClick and empty event args.
                Ui.Raise(close, "OnClick", EventArgs.Empty);
                // The active tab was "Model" at index 2, so only that tab is gone.
                Assert.Equal(new[] { "Log", "Results" }, tabs.TabItems.Cast<Control>().Select(c => c.Text));
            }
        }

        [Fact]
        public void Tab_container_shows_the_content_of_the_selected_tab()
        {
            TabControlContainer container = new TabControlContainer { Size = new Size(400, 200) };
            using (Form form = Ui.Host(container))
            {
                Label a = new Label { Text = "A" }, b = new Label { Text = "B" }, c = new Label { Text = "C" };
                container.addTabItem(null, "one", a);
                container.addTabItem(null, "two", b);
                container.addTabItem(null, "three", c);
                // The last added tab is selected, and its content is parented to the container.
                Assert.Same(c, container.SelectedTabItem);
                Assert.Same(container, c.Parent);

                container.selectTabItem(0);
                Assert.Same(a, container.SelectedTabItem);
                Assert.Same(container, a.Parent);
                // The page that was shown before is detached, so its Parent is null.
                Assert.Null(c.Parent);
                // From index 0, going to the previous tab wraps round to the last one, c.
                container.SelectPreviousTabItem();
                Assert.Same(c, container.SelectedTabItem);

                // c is shown at index 2; after swapping 0 and 2 the order is c, b, a and c stays
                // selected, now at index 0.
                container.swapTabItems(0, 2);
                Assert.Equal(new Control[] { c, b, a }, container.TabPages);
                Assert.Equal(0, container.SelectedTabIndex);

                // Removing the shown tab shows the one selected before it.
                container.removeTabItem(0);
                // The selection went from a to c, so removing c brings a back and parents it to
                // the container again.
                Assert.Same(a, container.SelectedTabItem);
                Assert.Same(container, a.Parent);
            }
        }

        [Fact]
        public void Trackbar_keeps_its_range_inside_minimum_and_maximum()
        {
            TrackbarEx trackbar = new TrackbarEx();
            // With the Range style the fact works with both Value1 and Value2.
            trackbar.Style = TrackbarStyle.Range;
            trackbar.Size = new Size(300, 50);
            using (Form form = Ui.Host(trackbar))
            {
                List<ValueEventArgs> events = new List<ValueEventArgs>();
                trackbar.ValueChanged += (s, e) => events.Add(e);
                trackbar.Minimum = 10;
                trackbar.Maximum = 90;
                // Values outside 10..90 are clamped rather than rejected: 5 becomes 10 and 150
                // becomes 90.
                trackbar.Value1 = 5;
                trackbar.Value2 = 150;
                Assert.Equal(10, trackbar.Value1);
                Assert.Equal(90, trackbar.Value2);
                // The last ValueChanged event carries the clamped range, not the requested values.
                ValueEventArgs last = events.Last();
                Assert.Equal(10, last.Range.Value1);
                Assert.Equal(90, last.Range.Value2);

                trackbar.Value1 = 40;
                // Lowering Maximum to 30, below Value1 of 40, pulls Value1 down to 30.
                trackbar.Maximum = 30;
                Assert.Equal(30, trackbar.Value1);
            }
        }

        [Fact]
        public void Menu_commands_sort_by_merge_order_and_a_context_menu_runs_them()
        {
            ContextMenuEx menu = new ContextMenuEx();
            string clicked = null;
            MenuItemEx open = new MenuItemEx("Open", (s, e) => clicked = "Open");
            // The merge orders are Open 20, separator 15 and Close 10.
            open.MergeOrder = 20;
            MenuItemEx close = new MenuItemEx("Close", (s, e) => clicked = "Close");
            close.MergeOrder = 10;
            // The separator's merge order is passed to the factory; in the sorted texts it shows
            // as "-".
            MenuItemEx sep = MenuItemEx.CreateSeparatorItem(15);
            menu.MenuItems.Add(open);
            menu.MenuItems.Add(sep);
            menu.MenuItems.Add(close);
            // Adding an item to MenuItems makes the menu its ParentControl.
            Assert.Same(menu, open.ParentControl);

            // With false the comparer sorts ascending here, giving 10, 15, 20.
            menu.MenuItems.Sort(new MenuItemComparerByMergeOrder(false));
            Assert.Equal(new[] { "Close", "-", "Open" }, menu.MenuItems.ToArray().Select(i => i.Text));
            // Exactly one item, the separator, has merge order 15.
            Assert.Single(menu.MenuItems.ItemsByMergeOrder(15));

            using (Form form = Ui.Host())
            {
                // TrackPopup takes screen coordinates, hence PointToScreen; DoEvents handles
                // pending messages before the strip is read.
                menu.TrackPopup(form.PointToScreen(new Point(10, 10)), false);
                Application.DoEvents();
                // The strip holds one item per menu item, in sorted order, with the separator
                // shown as a ToolStripSeparator.
                ToolStripItem[] shown = menu.Strip.Items.Cast<ToolStripItem>().ToArray();
                Assert.Equal(3, shown.Length);
                Assert.IsType<ToolStripSeparator>(shown[1]);
                // Sorting put Open last, so clicking the third shown item runs Open's handler.
                shown[2].PerformClick();
                Assert.Equal("Open", clicked);
                // The strip is closed before the form is disposed.
                menu.Strip.Close();
            }
            // Remove takes the item out of its parent menu, which leaves Close and the separator.
            open.Remove();
            Assert.Equal(2, menu.MenuItems.Count);
        }

        [Fact]
        public void Rich_tooltip_shows_its_text_at_the_point()
        {
            using (Form form = Ui.Host())
            using (RichToolTip tip = new RichToolTip(300))
            {
                // SetTooltip wraps the plain text in an RTF group, as GetTooltip's result shows.
                tip.SetTooltip(form, "Queue length");
                Assert.Equal("{\\rtf Queue length}", tip.GetTooltip(form));
                // Show takes a point and an RTF string, and the point becomes the tip's Location.
                tip.Show(new Point(120, 80), "{\\rtf1 Busy \\b server\\b0}");
                Application.DoEvents();
                Assert.True(tip.Visible);
                Assert.Equal(new Point(120, 80), tip.Location);
                RichTextBox box = tip.Controls.OfType<RichTextBox>().Single();
                // The box's Text is the rendered plain text, so the \b and \b0 control words no
                // longer appear in it.
                Assert.Contains("Busy server", box.Text);
                // Hide is called before the using blocks dispose the tip and the form.
                tip.Hide();
            }
        }

        [Fact]
        public void Tooltip_window_shows_a_hint_sized_to_its_text()
        {
            // No host form is made; ShowToolTip gets only the point and the text.
            ToolTipWindow tip = new ToolTipWindow();
            tip.ShowToolTip(new Point(200, 150), "Server busy: 12 waiting");
            Application.DoEvents();
            // The expected width is measured with the menu font on a 1x1 bitmap's Graphics.
            SizeF text;
            using (Bitmap bitmap = new Bitmap(1, 1))
            using (Graphics g = Graphics.FromImage(bitmap))
                text = g.MeasureString("Server busy: 12 waiting", SystemInformation.MenuFont);
            // The hint's window holds the text and the ten pixels of slack, less its border. It is left
            // as it is: HideToolTip's DestroyHandle throws on Mono, which takes every window for a control's.
            using (Graphics g = Graphics.FromHwnd(tip.Handle))
                Assert.InRange(g.VisibleClipBounds.Width, text.Width, text.Width + 10);
        }

        [Fact]
        public void Rebar_lays_bands_out_by_position_and_drops_a_removed_band()
        {
            RebarWrapper rebar = new RebarWrapper();
            rebar.Width = 400;
            using (Form form = Ui.Host(rebar))
            {
                ToolbarBase first = new ToolbarBase { Width = 100 };
                ToolbarBase second = new ToolbarBase { Width = 120 };
                // Bands.Add returns the band it was given, and wrapping a ToolbarBase sets that
                // toolbar's Band.
                BandWrapper a = rebar.Bands.Add(new BandWrapper("a", first));
                BandWrapper b = rebar.Bands.Add(new BandWrapper("b", second));
                Assert.Same(a, first.Band);
                // Bands can be looked up by the name passed to the BandWrapper constructor.
                Assert.Same(b, rebar.Bands["b"]);
                // The band added later is laid out to the right of the earlier one.
                Assert.True(second.Left > first.Left);

                // PerformLayout is called so the new Position of -1 is applied before the lefts
                // are compared; b now comes before a.
                b.Position = -1;
                rebar.PerformLayout();
                Assert.True(second.Left < first.Left);
                // BandFromPosition finds a band by its Position value.
                Assert.Same(b, rebar.Bands.BandFromPosition(-1));

                // Removing a band by name also detaches its toolbar from the rebar.
                rebar.Bands.Remove("b");
                Assert.Null(second.Parent);
                Assert.Single(rebar.Bands);
            }
        }

        [Fact]
        public void Wizard_goes_next_back_skips_pages_and_finishes()
        {
            // A plain Form is used instead of Ui.Host, with the three buttons as siblings of the
            // wizard.
            using (Form form = new Form())
            {
                WizardControl wizard = new WizardControl();
                wizard.Dock = DockStyle.Fill;
                Button back = new Button(), next = new Button(), finish = new Button();
                form.Controls.AddRange(new Control[] { wizard, back, next, finish });
                // From here the fact checks the buttons' Enabled state and drives the wizard only
                // by clicking them.
                wizard.BackButton = back;
                wizard.NextButton = next;
                wizard.FinishButton = finish;
                TestNavigator[] navs = new TestNavigator[4];
                for (int i = 0; i < 4; i++)
                {
                    WizardPage page = new WizardPage { Text = "Page" + i };
                    wizard.Controls.Add(page);
                    // Page 2 is marked to be skipped, and each page gets its own navigator that
                    // counts loads and saves.
                    navs[i] = new TestNavigator(wizard, page) { SkipIt = i == 2 };
                }
                // The form is shown and its messages are handled before the first assertions read
                // the current page.
                form.Show();
                Application.DoEvents();

                Assert.Equal("Page0", wizard.CurrentPage.Text);
                Assert.False(back.Enabled);
                next.PerformClick();
                Assert.Equal("Page1", wizard.CurrentPage.Text);
                // The second Next passes over Page2 because its Skip returns true, landing on
                // Page3, the last page.
                next.PerformClick();
                Assert.Equal("Page3", wizard.CurrentPage.Text);
                Assert.False(next.Enabled);
                // A skipped page is never loaded.
                Assert.Equal(0, navs[2].Loads);
                back.PerformClick();
                // Back also passes over Page2 and returns to Page1, whose navigator has one
                // recorded load at this point.
                Assert.Equal("Page1", wizard.CurrentPage.Text);
                Assert.Equal(1, navs[1].Loads);

                // Finish saves each visited page once, never saves the skipped Page2, and leaves
                // the form closed or hidden.
                finish.PerformClick();
                Assert.Equal(new[] { 1, 1, 0, 1 }, navs.Select(n => n.Saves));
                Assert.True(form.IsDisposed || !form.Visible);
            }
        }

        /// <summary>
        /// Skip returns the flag set for each page, and the load and save overrides only count
        /// their calls.
        /// </summary>
        internal class TestNavigator : PageNavigator
        {
            public bool SkipIt;
            public int Loads;
            public int Saves;

            public TestNavigator(WizardControl owner, WizardPage page) : base(owner, page) { }
            public override bool Skip() { return SkipIt; }
            public override void LoadPageData() { Loads++; }
            public override void SavePageData() { Saves++; }
        }

        [Fact]
        public void Proportion_panel_keeps_its_neighbour_at_a_share_of_the_parent()
        {
            Panel parent = new Panel { Size = new Size(400, 200) };
            ProportionPanel proportion = new ProportionPanel();
            Panel neighbour = new Panel { Dock = DockStyle.Left, Width = 50 };
            parent.Controls.Add(proportion);
            // The neighbour is docked left and added after the proportion panel.
            parent.Controls.Add(neighbour);
            using (Form form = Ui.Host(parent))
            {
                proportion.Proportion = 0.25;
                proportion.KeepProportion = true;
                // Once KeepProportion is on, the panel has taken the neighbour as its ClipControl.
                Assert.Same(neighbour, proportion.ClipControl);
                // A quarter of 801 is 200.25, and the neighbour is expected to be 200 wide.
                parent.Width = 801;
                Assert.Equal(200, neighbour.Width);
                // Setting Dock to Fill does not take effect: the panel stays docked left.
                proportion.Dock = DockStyle.Fill;
                Assert.Equal(DockStyle.Left, proportion.Dock);
                // A new NSButton is expected not to have the Selectable style.
                Assert.False(new NSButtonProbe().CanSelectProbe);
            }
        }

        /// <summary>
        /// Subclass only to reach the protected GetStyle.
        /// </summary>
        private class NSButtonProbe : NSButton
        {
            public bool CanSelectProbe { get { return GetStyle(ControlStyles.Selectable); } }
        }

        [Fact]
        public void Csv_text_converts_to_and_from_a_string_array()
        {
            // One cell contains the separator and one is null, which exercises quoting and empty
            // output.
            string[,] table = { { "Name", "Value" }, { "a;b", "1" }, { "c", null } };
            // Only the cell containing ";" is wrapped in the quote char, the null cell writes as
            // an empty field, and rows are joined by "\n" with no trailing newline.
            string csv = ConvertCsv.ArrayToCsv(table, ";", "\n", '"', true);
            Assert.Equal("Name;Value\n\"a;b\";1\nc;", csv);
            // Parsing back strips the quotes and does not split inside them, so row 1, column 0 is
            // a;b again.
            string[,] back = ConvertCsv.CSVToArray(csv, ";", "\n", '"');
            Assert.Equal(3, back.GetLength(0));
            Assert.Equal("a;b", back[1, 0]);
            Assert.Equal("1", back[1, 1]);
        }

        [Fact]
        public void List_view_hands_each_cell_to_its_custom_draw()
        {
            // OwnerDraw stays false; DrawingListView turns on CustomDraw in its constructor
            // instead.
            DrawingListView list = new DrawingListView { Size = new Size(300, 150), OwnerDraw = false };
            list.Columns.Add("Task", 100);
            list.Columns.Add("Detail", 150);
            list.Items.Add(new ListViewItem(new[] { "t1", "first" }));
            list.Items.Add(new ListViewItem(new[] { "t2", "second" }));
            using (Form form = Ui.Host(list))
            {
                list.Items[1].Selected = true;
                list.Refresh();
                Application.DoEvents();
                // Drawn holds item:subitem pairs; 1:1 is the second row's Detail cell.
                Assert.Contains("1:1", list.Drawn);
                Assert.Contains("0:0", list.Drawn);
                Assert.True(list.IsRowSelected(1));
                Assert.False(list.IsRowSelected(0));
                // GetSubItemRect(row, column) matches the bounds WinForms reports for that
                // subitem.
                Assert.Equal(list.Items[1].SubItems[1].Bounds, list.GetSubItemRect(1, 1));
                // The header hook is the CountingHook returned by the overridden factory.
                CountingHook hook = Assert.IsType<CountingHook>(list.Header);
                list.Refresh();
                Application.DoEvents();
                // After another refresh, messages have reached the hook's WndProc.
                Assert.True(hook.Messages > 0);
            }
        }

        /// <summary>
        /// Counts each message its WndProc sees, then passes it on to the base hook.
        /// </summary>
        internal class CountingHook : ListViewEx.HeaderHook
        {
            public int Messages;

            public CountingHook(ListViewEx lv) : base(lv) { }

            protected override void WndProc(ref Message m)
            {
                Messages++;
                base.WndProc(ref m);
            }
        }

        /// <summary>
        /// List view whose custom-draw override records each cell it is asked to draw and paints it
        /// itself.
        /// </summary>
        internal class DrawingListView : ListViewEx
        {
            public HashSet<string> Drawn = new HashSet<string>();

            public DrawingListView()
            {
                // Set in the constructor, before Ui.Host creates the control's handle.
                CustomDraw = true;
            }

            protected override HeaderHook CreateHeaderHookInstance()
            {
                return new CountingHook(this);
            }

            protected override IntPtr DoListCustomDrawing(ref NMLVCUSTOMDRAW lvcd)
            {
                // In the list view custom-draw structure, dwItemSpec is the row index and iSubItem
                // the column.
                Drawn.Add(lvcd.nmcd.dwItemSpec + ":" + lvcd.iSubItem);
                // The cell's RECT fields give the rectangle that is filled light yellow on the
                // device context the draw message supplies.
                using (Graphics g = Graphics.FromHdc(lvcd.nmcd.hdc))
                    g.FillRectangle(Brushes.LightYellow, Rectangle.FromLTRB(lvcd.nmcd.rc.left, lvcd.nmcd.rc.top, lvcd.nmcd.rc.right, lvcd.nmcd.rc.bottom));
                // CDRF_SKIPDEFAULT tells the list view not to paint the cell itself after this
                // fill.
                return new IntPtr(CDRF_SKIPDEFAULT);
            }
        }
    }
}
