// The short example of ComCtrlsNet: a form hosting the grid (text, combo and check box cells,
// tree rows, header sort), a tab control, the range trackbar, a rebar with a toolbar band and a
// three-page wizard.
using System;
using System.Drawing;
using System.Windows.Forms;
using ComCtrlsNet;
using ComCtrlsNet.GridControlInternals;

namespace ComCtrlsNetExample
{
    public static class Program
    {
        /// <summary>
        /// Windows Forms needs a single-threaded apartment on the UI thread.
        /// </summary>
        [STAThread]
        public static void Main()
        {
            // Must run before any control is created so the controls are drawn with visual styles.
            Application.EnableVisualStyles();
            // Shows the form and runs the message loop until the form closes.
            Application.Run(new ExampleForm());
        }
    }

    /// <summary>
    /// A cell behaviour that edits its cell in a combo box of fixed choices.
    /// </summary>
    public class ComboCellBehavior : CellBaseBehavior
    {
        /// <summary>
        /// Each editing session fills a new combo editor from this array.
        /// </summary>
        private string[] _choices;

        public ComboCellBehavior(ICell cell, string[] choices) : base(cell)
        {
            _choices = choices;
        }

        /// <summary>
        /// A new combo is built for every edit and stored in _cellEditor before the base call, so
        /// the base call runs with the combo already in place.
        /// </summary>
        public override void OnStartEditing(GridPanel ownerControl, CellEditInitArgs e)
        {
            CellComboEditor editor = new CellComboEditor();
            editor.Items.AddRange(_choices);
            _cellEditor = editor;
            base.OnStartEditing(ownerControl, e);
        }
    }

    public class ExampleForm : Form
    {
        public GridControl Grid;
        public TabControlCore Tabs;
        public TrackbarEx Trackbar;
        public WizardControl Wizard;
        public RebarWrapper Rebar;
        public Label Status;

        public ExampleForm()
        {
            Text = "ComCtrlsNet example";
            ClientSize = new Size(900, 560);

            Rebar = new RebarWrapper();
            ToolbarBase toolbar = new ToolbarBase();
            toolbar.BackColor = Color.LightSteelBlue;
            Rebar.Bands.Add(new BandWrapper("main", toolbar));

            Grid = new GridControl();
            Grid.Location = new Point(10, 40);
            Grid.Size = new Size(520, 300);
            FillGrid(Grid);

            Tabs = new TabControlCore();
            Tabs.Location = new Point(550, 40);
            Tabs.Size = new Size(330, 26);
            // These calls make three tabs, named Model, Results and Log.
            Tabs.addTabItem(null, "Model");
            Tabs.addTabItem(null, "Results");
            Tabs.addTabItem(null, "Log");
            // The event only hands over an index, and the handler removes the tab at that index.
            Tabs.TabItemRemoved += delegate (int index) { Tabs.removeTabItem(index); };

            Trackbar = new TrackbarEx();
            // Range style uses two values. The Minimum and Maximum are set before Value1 and
            // Value2, so 20 and 70 are given inside the range 0–100.
            Trackbar.Style = TrackbarStyle.Range;
            Trackbar.Location = new Point(550, 90);
            Trackbar.Size = new Size(330, 50);
            Trackbar.Minimum = 0;
            Trackbar.Maximum = 100;
            Trackbar.Value1 = 20;
            Trackbar.Value2 = 70;

            Status = new Label();
            Status.Location = new Point(550, 150);
            Status.Size = new Size(330, 40);
            // Both values are read on each change, giving for example "Range 20 - 70". The label
            // stays empty until the first change.
            Trackbar.ValueChanged += delegate (object s, ValueEventArgs e) { Status.Text = "Range " + Trackbar.Value1 + " - " + Trackbar.Value2; };

            Controls.Add(Grid);
            Controls.Add(Tabs);
            Controls.Add(Trackbar);
            Controls.Add(Status);
            Controls.Add(BuildWizard());
            Controls.Add(Rebar);
        }

        private static void FillGrid(GridControl grid)
        {
            // CellBase.Invalidate repaints only while the grid's IsUpdated is false. The cells
            // below are filled between BeginUpdate and EndUpdate.
            grid.BeginUpdate();
            grid.Columns.Add(new ColumnInfoBase(30), 1);
            grid.Columns.Add(new ColumnInfoBase(160), 1);
            grid.Columns.Add(new ColumnInfoBase(120), 1);
            grid.Columns.Add(new ColumnInfoBase(70), 1);
            // The loop below uses rows 0–6 and columns 0–3. Row 0 holds the headers, and rows 1–6
            // hold one entry of names each.
            grid.Rows.Add(new RowInfoBase(20), 7);
            // The first row and the first column are the fixed header row and column.
            grid.Rows.FixedCount = 1;
            grid.Columns.FixedCount = 1;

            grid.Cells[0, 0] = new CellTopHeaderBase("");
            grid.Cells[0, 1] = new CellTopHeaderBase("Item");
            grid.Cells[0, 1].CellBehavior = new CellTopHeaderSortBehavior(grid.Cells[0, 1]);
            grid.Cells[0, 2] = new CellTopHeaderBase("Kind");
            grid.Cells[0, 3] = new CellTopHeaderBase("Done");
            string[] names = { "item10", "item2", "station", "item1", "queue", "resource" };
            // Levels are read as levels[r - 1]. With these levels, item10 leads item2 and station,
            // and item1 leads queue and resource.
            int[] levels = { 0, 1, 1, 0, 1, 1 };
            for (int r = 1; r < 7; r++)
            {
                grid.Cells[r, 0] = new CellLeftHeaderBase();
                grid.Cells[r, 1] = new CellHierarchical(names[r - 1], levels[r - 1]);
                // Rows 2, 4 and 6 start as "Process", and rows 1, 3 and 5 start as "Delay".
                CellBase kind = new CellBase(r % 2 == 0 ? "Process" : "Delay");
                kind.CellBehavior = new ComboCellBehavior(kind, new string[] { "Process", "Delay", "Decide" });
                grid.Cells[r, 2] = kind;
                // The value must be a bool for CellCheckBoxDraw to show a tick. Here r % 3 == 0
                // checks rows 3 and 6.
                CellBase done = new CellBase(r % 3 == 0);
                done.CellDraw = new CellCheckBoxDraw(done);
                done.CellBehavior = new CellCheckBoxBehavior(done);
                grid.Cells[r, 3] = done;
            }
            grid.EndUpdate(true);
            // (1, 1) is the first cell past the fixed header row and column.
            grid.CurrentCellPos.SetPosition(new Position(1, 1));
        }

        private Control BuildWizard()
        {
            Panel host = new Panel();
            host.Location = new Point(10, 360);
            host.Size = new Size(520, 180);
            host.BorderStyle = BorderStyle.FixedSingle;

            // The wizard is 140 high inside the 180-high host, which leaves room for the buttons
            // at y 145.
            Wizard = new WizardControl();
            Wizard.Location = new Point(0, 0);
            Wizard.Size = new Size(518, 140);
            Wizard.WizardCaption = "Example wizard";
            string[] titles = { "Welcome", "Options", "Summary" };
            foreach (string title in titles)
            {
                WizardPage page = new WizardPage();
                page.Text = title;
                Label l = new Label();
                l.Text = "Page: " + title;
                l.Location = new Point(10, 10);
                l.AutoSize = true;
                page.Controls.Add(l);
                Wizard.Controls.Add(page);
                new PageNavigator(Wizard, page);
            }

            Button back = new Button(); back.Text = "< Back"; back.Location = new Point(250, 145);
            Button next = new Button(); next.Text = "Next >"; next.Location = new Point(335, 145);
            Button finish = new Button(); finish.Text = "Finish"; finish.Location = new Point(420, 145);
            // The buttons belong to the host panel, not the wizard, and are only handed to the
            // wizard here.
            Wizard.BackButton = back;
            Wizard.NextButton = next;
            Wizard.FinishButton = finish;
            host.Controls.AddRange(new Control[] { Wizard, back, next, finish });
            return host;
        }
    }
}
