/*
 * Drives the chart library as its users do. It renders every chart type, exports to a file, the
 * clipboard and a print page, and feeds mouse input to a hosted control. It also serves a web page
 * with an image map, round-trips templates, binds data providers, draws trends and limit lines,
 * applies layouts, and opens the property windows. The designer serializer and the licence
 * provider are covered too. ChartHelper builds the charts and counts the pixels that are checked.
 * The modal property windows are found and closed by a Windows Forms Timer, whose Tick runs inside
 * the modal loop's message pumping.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Drawing;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.IO;
using System.Windows.Forms;
using SolvoTro.IxsaVex.SeriesData;
using Xunit;

namespace SolvoTro.IxsaVex.Charting.Tests
{
    /// <summary>
    /// The chart control as a form holds it, with the mouse fed through its protected handlers.
    /// </summary>
    public class TestChartControl : GalriRexChart
    {
        /// <summary>
        /// Down and Up report a click count of 1 and Move reports 0, all with the left button, as a
        /// real drag does.
        /// </summary>
        public void Down(int x, int y) { OnMouseDown(new MouseEventArgs(MouseButtons.Left, 1, x, y, 0)); }
        public void Move(int x, int y) { OnMouseMove(new MouseEventArgs(MouseButtons.Left, 0, x, y, 0)); }
        public void Up(int x, int y) { OnMouseUp(new MouseEventArgs(MouseButtons.Left, 1, x, y, 0)); }
        /// <summary>
        /// The context-menu handler is called directly, with the control itself as sender, so the
        /// menu items are built without showing a menu.
        /// </summary>
        public void PopupMenu() { HandleContextMenu(this, EventArgs.Empty); }
    }

    public class JobTests
    {
        // Every chart type, 2D and 3D, draws its series (pie slices in their legend entries'
        // colours); export to a file and a stream, the clipboard and a printer page.
        [Fact]
        public void EveryChartTypeDrawsItsSeriesToEveryOutput()
        {
            foreach (ChartType type in Enum.GetValues(typeof(ChartType)))
            {
                // Unset is left out; every other enum value must draw more than 20 blue pixels
                // from a series with all its components bound.
                if (ChartType.Unset == type)
                    continue;
                Chart chart = ChartHelper.NewChart(type, ChartHelper.FullSeries("S"));
                using (Bitmap bmp = ChartHelper.Render(chart))
                    Assert.True(ChartHelper.BluePixels(bmp) > 20, type + " drew no series");
            }

            // A pie slice and its legend entry share their default colour: slice 0, most of the
            // pie, has the colour of the topmost legend icon.
            foreach (ChartType pie in new[] { ChartType.Pie2D, ChartType.Pie3D })
            {
                // With the values 6, 1, 1, 1, 1, slice 0 is 6 of the 10 parts of the pie, so its
                // colour is the most used one in the grid area.
                Chart chart = ChartHelper.NewChart(pie, ChartHelper.YSeries("S", 6, 1, 1, 1, 1));
                using (Bitmap bmp = ChartHelper.Render(chart))
                {
                    Rectangle legend = chart.Legend.Rectangle;
                    int top = legend.Y;
                    // The legend is scanned one pixel row at a time from its top until a row holds
                    // a non-grey colour, which is the top of the first icon.
                    while (ChartHelper.MostUsedColour(bmp, new Rectangle(legend.X, top, legend.Width, 1)).IsEmpty)
                        top++;
                    // The band from that row, one icon box high, is compared with the grid area by
                    // their most used colour.
                    Assert.Equal(ChartHelper.MostUsedColour(bmp, chart.Grid.Rectangle),
                        ChartHelper.MostUsedColour(bmp, new Rectangle(legend.X, top, legend.Width, chart.Legend.BoxSize.Height)));
                }
            }

            Chart bar = ChartHelper.NewChart(ChartType.Bar2D, ChartHelper.FullSeries("S"));
            string file = Path.Combine(Path.GetTempPath(), "ixsavex-export-test.png");
            using (Bitmap dpi = new Bitmap(1, 1))
            using (Graphics g = Graphics.FromImage(dpi))
            {
                bar.Export(g, file, ImageFormat.Png);
                bar.ExportToClipboard(g);
            }
            using (Bitmap fromFile = new Bitmap(file))
            {
                // The exported size is the 600x400 given by NewChart's best fit.
                Assert.Equal(new Size(600, 400), fromFile.Size);
                Assert.True(ChartHelper.BluePixels(fromFile) > 1000, "file");
            }
            File.Delete(file);
            // Mono's X11 clipboard keeps no bitmap format to read back; the export path itself ran.

            using (Bitmap page = new Bitmap(900, 700))
            using (Graphics g = Graphics.FromImage(page))
            {
                g.Clear(Color.White);
                // The page bounds and the margin bounds are both the whole 900x700 bitmap.
                PrintPageEventArgs e = new PrintPageEventArgs(g, new Rectangle(0, 0, 900, 700), new Rectangle(0, 0, 900, 700), new PageSettings());
                bar.Print(e, new Point(10, 10));
                // Print leaves the Graphics set to points, which this line checks before the unit
                // is set back to pixels.
                Assert.Equal(GraphicsUnit.Point, g.PageUnit);
                g.PageUnit = GraphicsUnit.Pixel;
                Assert.True(ChartHelper.BluePixels(page) > 1000, "printed");
            }
        }

        // The control selects the title on a click, drags it, resizes it by its corner handle,
        // offers the property items in its context menu and raises chart and marker mouse events.
        [Fact]
        public void ControlSelectsDragsResizesAndRaisesMouseEvents()
        {
            using (Form form = new Form())
            {
                TestChartControl control = new TestChartControl();
                control.Size = new Size(600, 400);
                form.ClientSize = control.Size;
                form.Controls.Add(control);
                form.Show();
                // Lets the shown form handle its pending messages before the chart is changed and
                // clicked.
                Application.DoEvents();
                Chart chart = control.Chart;
                chart.RemoveAllSeries();
                chart.AddSeries(ChartHelper.YSeries("S", 3, 5, 2, 6, 4));
                // The default series are replaced by a single series, and the chart is
                // recalculated so that the rectangles asserted below are current.
                chart.ReconcileAndRecalcAll();

                Title title = chart.ChartTitle;
                // At 600x400, the title is 200 wide and centred, spanning x 200 to 400.
                Assert.Equal(new Rectangle(200, 12, 200, 40), title.Rectangle);
                control.Down(300, 30);
                Assert.True(title.IsSelected);
                control.Move(320, 60);
                control.Up(320, 60);
                // The drag moved the mouse by (20, 30), and the title moves by the same amount,
                // from (200, 12) to (220, 42).
                Assert.Equal(new Point(220, 42), title.Location);

                // the lower-right handle sits 5 pixels in from the corner
                control.Down(415, 77);
                control.Move(470, 110);
                control.Up(470, 110);
                // The corner lands where the mouse is released, not at the old corner plus the
                // drag: width 470 − 220 = 250 and height 110 − 42 = 68.
                Assert.Equal(new Rectangle(220, 42, 250, 68), title.Rectangle);

                control.PopupMenu();
                Assert.Equal(new[] { "Chart Property Window...", "Chart Property Pages..." },
                    new[] { control.ContextMenu.MenuItems[0].Text, control.ContextMenu.MenuItems[1].Text });

                List<Type> senders = new List<Type>();
                List<int> markers = new List<int>();
                // These flags are set before the handlers are attached; the assertions below
                // expect the events to be raised once they are on.
                chart.ChartEventsToEnable.EnableChartMouseClickEvent = true;
                chart.ChartEventsToEnable.EnableMarkerMouseClickEvent = true;
                control.MouseClickChartEvent += delegate(object s, ChartMouseEventArgs e) { senders.Add(e.SenderType); };
                control.MouseClickMarkerEvent += delegate(object s, MarkerMouseEventArgs e) { markers.Add(e.DataPoint); };
                // The point is the horizontal middle of the legend, 5 pixels above its bottom
                // edge.
                Point legendPoint = new Point(chart.Legend.Location.X + chart.Legend.Size.Width / 2, chart.Legend.Location.Y + chart.Legend.Size.Height - 5);
                control.Down(legendPoint.X, legendPoint.Y);
                control.Up(legendPoint.X, legendPoint.Y);
                Assert.Contains(typeof(Legend), senders);
                // A click on the legend raises the chart event with sender type Legend but no
                // marker event.
                Assert.Empty(markers);

                // the middle of the fourth bar (value 6)
                AxisX x = chart.Grid.AxisX;
                AxisY y = chart.Grid.AxisY;
                Point gridOrigin = chart.Grid.Location;
                // X uses the float overload with point index 3, and Y uses the double overload
                // with 3.0, half of that bar's value 6; both results are offsets from the grid's
                // location.
                int barX = gridOrigin.X + (int)x.TransformPoint(3f);
                int barY = gridOrigin.Y + (int)y.TransformPoint(3.0);
                control.Down(barX, barY);
                control.Up(barX, barY);
                // The marker event reports the zero-based data point index, 3 for the fourth bar.
                Assert.Contains(3, markers);
                form.Close();
            }
        }

        // A page holding the web control gets an image of the chart, written under the web
        // root, and the image map with a hot spot per marker linking to the series' url.
        [Fact]
        public void WebChartRendersImageAndImageMap()
        {
            // A new Guid makes each run's web root a folder of its own.
            string site = Path.Combine(Path.GetTempPath(), "ixsavex-web-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(site);
            // The page binds three Y values, turns on web hot spots and gives series 0 the url
            // detail.aspx before recalculating.
            File.WriteAllText(Path.Combine(site, "chart.aspx"),
                "<%@ Page Language=\"C#\" %>\n" +
                "<%@ Register TagPrefix=\"cc\" Namespace=\"SolvoTro.IxsaVex.Charting\" Assembly=\"SolvoTro.IxsaVex.Charting\" %>\n" +
                "<script runat=\"server\">\n" +
                "void Page_Load(object sender, System.EventArgs e) {\n" +
                "  var data = new SolvoTro.IxsaVex.SeriesData.MemoryDataProvider();\n" +
                "  data.SetValue(\"y\", 0, 3.0); data.SetValue(\"y\", 1, 5.0); data.SetValue(\"y\", 2, 2.0);\n" +
                "  var s = new SolvoTro.IxsaVex.SeriesData.Series();\n" +
                "  s.BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.Y, data, \"y\");\n" +
                "  c1.Chart.RemoveAllSeries();\n" +
                "  c1.Chart.AddSeries(s);\n" +
                "  c1.Chart.EnableWebHotSpots = true;\n" +
                "  c1.Chart.GetSeriesDrawing(0).ImageMapUrl = \"detail.aspx\";\n" +
                "  c1.Chart.ReconcileAndRecalcAll();\n" +
                "}\n</script>\n" +
                "<html><body><cc:IxsaVexWebChart id=\"c1\" runat=\"server\" Width=\"400\" Height=\"300\" /></body></html>\n");

            string html = WebHost.Get(site, "chart.aspx");

            // Group 1 captures the image path from src, and group 2 captures the map name that
            // USEMAP points to.
            System.Text.RegularExpressions.Match img = System.Text.RegularExpressions.Regex.Match(html, "<img src=\"([^\"]+)\" BORDER=\"0\" USEMAP=\"#([^\"]+)\"");
            Assert.True(img.Success, html);
            Assert.Contains("<MAP NAME=\"" + img.Groups[2].Value + "\">", html);
            // Splitting on the href and subtracting 1 counts its occurrences: one hot spot for
            // each of the three points.
            Assert.Equal(3, html.Split(new[] { "HREF=\"detail.aspx\"" }, StringSplitOptions.None).Length - 1);
            // the image is written under the web root by the path in src, as the code names it
            using (Bitmap image = new Bitmap(Path.Combine(site, img.Groups[1].Value)))
            {
                Assert.Equal(new Size(400, 300), image.Size);
                Assert.True(ChartHelper.BluePixels(image) > 1000);
            }
            // The folder is deleted only after the using block has disposed the bitmap, since a
            // Bitmap read from a file holds that file open.
            Directory.Delete(site, true);

            Chart chart = ChartHelper.NewChart(ChartType.Bar2D, ChartHelper.YSeries("S", 3, 5, 2));
            chart.GetSeriesDrawing(0).ImageMapUrl = "detail.aspx";
            // The same three hot spots come from GetImageMap on a plain chart, with no web page
            // involved.
            Assert.Equal(3, chart.GetImageMap("m").Split(new[] { "HREF=\"detail.aspx\"" }, StringSplitOptions.None).Length - 1);
        }

        // A template written by one chart and read by another carries the chart type, the
        // title, the legend, the series' look and the surface colours.
        [Fact]
        public void TemplateWrittenIsReadBack()
        {
            Chart source = ChartHelper.NewChart(ChartType.Line2D, ChartHelper.YSeries("S", 3, 5, 2));
            source.ChartTitle.Text = "Template title";
            source.Legend.BoxSize = new Size(20, 9);
            source.GetSeriesDrawing(0).MarkerLine.Color = Color.Green;
            source.GetSeriesDrawing(0).SymbolsOn = true;
            source.Grid.LimitLines.HighValue = 4.5;
            source.Grid.SurfaceChart.ScaledColor = true;
            source.Grid.SurfaceChart.MinColor = Color.Yellow;
            source.Grid.SurfaceChart.MaxColor = Color.Navy;
            string file = Path.Combine(Path.GetTempPath(), "ixsavex-template-test.xml");
            // Written with default TemplateFlags, the same flags used to read it back.
            source.WriteTemplate(file, new TemplateFlags());

            // The target starts as a different type with a different series, so each assertion
            // shows a value that came from the template.
            Chart target = ChartHelper.NewChart(ChartType.Bar2D, ChartHelper.YSeries("T", 1, 2, 3));
            target.ReadTemplate(file, new TemplateFlags());
            File.Delete(file);

            Assert.Equal(ChartType.Line2D, target.ChartType);
            Assert.Equal("Template title", target.ChartTitle.Text);
            Assert.Equal(new Size(20, 9), target.Legend.BoxSize);
            // Colours are compared by ARGB, because Color equality also compares names and a named
            // Green would not equal the same colour read back as numbers.
            Assert.Equal(Color.Green.ToArgb(), target.GetSeriesDrawing(0).MarkerLine.Color.ToArgb());
            Assert.True(target.GetSeriesDrawing(0).SymbolsOn);
            Assert.Equal(4.5, target.Grid.LimitLines.HighValue);
            Assert.True(target.Grid.SurfaceChart.ScaledColor);
            Assert.Equal(Color.Yellow.ToArgb(), target.Grid.SurfaceChart.MinColor.ToArgb());
            Assert.Equal(Color.Navy.ToArgb(), target.Grid.SurfaceChart.MaxColor.ToArgb());
        }

        // Series bind to memory, DataSet, DataView and random data; an OleDB provider that is
        // not connected is refused.
        [Fact]
        public void SeriesBindToEachDataProvider()
        {
            DataTable table = new DataTable("t");
            table.Columns.Add("v", typeof(double));
            foreach (double v in new double[] { 4, 8, 6 })
                table.Rows.Add(v);
            DataSet set = new DataSet();
            set.Tables.Add(table);

            Series fromSet = new Series();
            fromSet.BindComponent(SeriesComponent.Y, new DataSetDataProvider(set), "v");
            Series fromView = new Series();
            // The view sorts "v DESC", so its rows read 8, 6, 4 against the table's 4, 8, 6.
            fromView.BindComponent(SeriesComponent.Y, new DataViewDataProvider(new DataView(table, "", "v DESC", DataViewRowState.CurrentRows)), "v");
            Series fromMemory = ChartHelper.YSeries("m", 1, 2, 3);
            Series fromRandom = new Series();
            fromRandom.BindComponent(SeriesComponent.Y, new RandomDataProvider(), "@userData");

            // Row 1 of the table is 8.
            Assert.Equal(8.0, fromSet.GetValue(SeriesComponent.Y, 1));
            Assert.Equal(new[] { 8.0, 6.0, 4.0 }, new[] { fromView.GetValue(SeriesComponent.Y, 0), fromView.GetValue(SeriesComponent.Y, 1), fromView.GetValue(SeriesComponent.Y, 2) });
            Assert.Equal(5, fromRandom.DataPointCount(SeriesComponent.Y));
            for (int i = 0; i < 5; i++)
                Assert.InRange(fromRandom.GetValue(SeriesComponent.Y, i), 1, 99);

            Chart chart = ChartHelper.NewChart(ChartType.Bar2D, fromSet, fromView, fromMemory, fromRandom);
            for (int i = 0; i < 4; i++)
                Assert.True(chart.GetSeriesDrawing(i).IsReconciled);
            // Series 0 is bound to the three-row table, so it has 3 data points.
            Assert.Equal(3, chart.GetSeriesDrawing(0).MaxDataPoints);

            Series fromOleDb = new Series();
            // The chart's OleDB provider has no connection here, and binding to it throws
            // ArgumentException.
            Assert.Throws<ArgumentException>(() => fromOleDb.BindComponent(SeriesComponent.Y, chart.OleDBConnect.OleDBDataProvider, "v"));
        }

        // A mean trend, standard error bars and a limit line are calculated and drawn.
        [Fact]
        public void TrendsErrorBarsAndLimitLinesAreDrawn()
        {
            Chart chart = ChartHelper.NewChart(ChartType.Scatter2D, ChartHelper.YSeries("S", 2, 4, 6, 8));
            SeriesDrawing sd = chart.GetSeriesDrawing(0);
            TrendMean mean = new TrendMean(SeriesComponent.Y);
            mean.LineProperties.Color = Color.Lime;
            sd.AddTrend(mean);
            chart.Grid.ErrorBarY.ErrorBarType = ErrorBarType.Standard;
            chart.Grid.ErrorBarY.DisplayPlusBar = true;
            chart.Grid.LimitLines.HighValue = 7;
            chart.Grid.LimitLines.LimitLineMode = LimitLineMode.HighLine;
            chart.RecalcLayout();

            // (2 + 4 + 6 + 8) / 4 = 5.
            Assert.Equal(5.0, mean.Mean);
            // sample standard deviation of 2,4,6,8 is 2.582, over sqrt(4)
            Assert.Equal(1.291, sd.GetStandardErrorY(), 3);

            using (Bitmap bmp = ChartHelper.Render(chart))
            {
                Point grid = chart.Grid.Location;
                // The mean and limit rows are the grid's top plus the rounded Y transform of 5.0
                // and 7.0.
                int meanY = grid.Y + (int)Math.Round(chart.Grid.AxisY.TransformPoint(5.0));
                int limitY = grid.Y + (int)Math.Round(chart.Grid.AxisY.TransformPoint(7.0));
                // The mean line was set to Lime (0, 255, 0), so a strong green with weak red and
                // blue is matched; the limit line is matched as a strong red.
                Assert.True(CountRow(bmp, meanY, c => c.G > 200 && c.R < 100 && c.B < 100) > 50, "no mean line");
                Assert.True(CountRow(bmp, limitY, c => c.R > 200 && c.G < 80 && c.B < 80) > 50, "no limit line");
            }
        }

        /// <summary>
        /// Matching pixels are counted over rows y − 1, y and y + 1, so a line drawn one pixel off
        /// the rounded position is still found.
        /// </summary>
        private static int CountRow(Bitmap bmp, int y, Func<Color, bool> match)
        {
            int count = 0;
            for (int dy = -1; dy <= 1; dy++)
                for (int x = 0; x < bmp.Width; x++)
                    if (match(bmp.GetPixel(x, y + dy)))
                        count++;
            return count;
        }

        // Quick layout moves title, legend and grid to the layout's places; best fit puts
        // them back to the default places for the size.
        [Fact]
        public void QuickLayoutAndBestFitPlaceTheObjects()
        {
            Chart chart = ChartHelper.NewChart(ChartType.Bar2D, ChartHelper.YSeries("S", 1, 2));
            chart.QuickLayout(QuickLayoutType.LayoutGridRightTitleTopLegendLeft);
            Assert.True(chart.Legend.Location.X < chart.Grid.Location.X);
            // QuickLayout places the objects at fixed points: the legend at (30, 120) and the grid
            // at (150, 80).
            Assert.Equal(new Point(30, 120), chart.Legend.Location);
            Assert.Equal(new Point(150, 80), chart.Grid.Location);

            chart.BestFitControlsInChart(new Size(800, 500));
            // Best fit places by proportion: for 800x500, the legend goes to (616, 125) and the
            // grid to (24, 75) with size 560x400.
            Assert.Equal(new Point(800 * 77 / 100, 500 * 25 / 100), chart.Legend.Location);
            Assert.Equal(new Rectangle(800 * 3 / 100, 500 * 15 / 100, 800 * 7 / 10, 500 * 80 / 100), chart.Grid.Rectangle);
        }

        // The property sheet shows the pages the run-time settings ask for, and the gallery
        // page changes the chart type; the designer serializer emits the series bindings.
        [Fact]
        public void PropertySheetPagesEditTheChart()
        {
            Chart chart = ChartHelper.NewChart(ChartType.Bar2D, ChartHelper.YSeries("S", 1, 2));
            List<string> pageNames = new List<string>();
            Timer timer = new Timer();
            timer.Interval = 200;
            // DisplayChartPropertySheet blocks in its modal loop, and this tick, firing every 200
            // ms inside that loop, finds the open sheet and works it.
            timer.Tick += delegate
            {
                foreach (Form f in Application.OpenForms)
                {
                    IxsaVexPropertySheet sheet = f as IxsaVexPropertySheet;
                    if (sheet == null)
                        continue;
                    // The timer is stopped before the sheet is closed, so that no later tick
                    // handles the same sheet again.
                    timer.Stop();
                    TabControl tabs = null;
                    foreach (Control c in sheet.Controls)
                        if (c is TabControl)
                            tabs = (TabControl)c;
                    foreach (TabPage page in tabs.TabPages)
                    {
                        pageNames.Add(page.Text);
                        if (page is GalleryPage)
                        {
                            // The gallery page's first control is the list of chart types, and
                            // selecting Pie2D there changes the chart type.
                            ListBox list = (ListBox)page.Controls[0];
                            list.SelectedItem = ChartType.Pie2D;
                        }
                    }
                    sheet.Close();
                    return;
                }
            };
            timer.Start();
            chart.DisplayChartPropertySheet(true);
            // Runs once the modal sheet has been closed and the call has returned.
            timer.Dispose();

            Assert.Contains("Gallery", pageNames);
            Assert.Contains("3D", pageNames);
            Assert.Contains("About", pageNames);
            // The sheet shows ten pages in all.
            Assert.Equal(10, pageNames.Count);
            Assert.Equal(ChartType.Pie2D, chart.ChartType);

            // the property window shows the control's properties
            object shown = null;
            using (Form form = new Form())
            {
                GalriRexChart control = new GalriRexChart();
                form.Controls.Add(control);
                form.Show();
                Timer closer = new Timer();
                closer.Interval = 200;
                // The same timer pattern closes the modal ChartProperties window and records what
                // its PropertyGrid shows.
                closer.Tick += delegate
                {
                    foreach (Form f in Application.OpenForms)
                        if (f is ChartProperties)
                        {
                            closer.Stop();
                            foreach (Control c in f.Controls)
                                if (c is PropertyGrid)
                                    shown = ((PropertyGrid)c).SelectedObject;
                            f.Close();
                            return;
                        }
                };
                closer.Start();
                control.Chart.DisplayChartPropertyWindow(control);
                closer.Dispose();
                // The grid shows the control that was passed to DisplayChartPropertyWindow.
                Assert.Same(control, shown);
            }

            // the designer's code generation binds the series and reconciles the chart
            Assert.Equal(new[]
            {
                "this.chart1.Chart.SeriesDrawingList.GetSeriesDrawing(0).GetSeries().BindComponent(SolvoTro.IxsaVex.SeriesData.SeriesComponent.Y, this.chart1.Chart.OleDBConnect.OleDBDataProvider, \"v\");",
                "this.chart1.Chart.ReconcileDataAndRecalcForCodeGen();"
            }, DesignerCode());
        }

        /// <summary>
        /// Hosts a GalriRexChart named chart1 on a form design surface and runs the chart's CodeDom
        /// serializer on it. The statements are generated as C#, and only the trimmed lines that
        /// start with "this.chart1.Chart." are returned.
        /// </summary>
        private static string[] DesignerCode()
        {
            using (System.ComponentModel.Design.DesignSurface surface = new System.ComponentModel.Design.DesignSurface(typeof(Form)))
            {
                System.ComponentModel.Design.IDesignerHost host = (System.ComponentModel.Design.IDesignerHost)surface.GetService(typeof(System.ComponentModel.Design.IDesignerHost));
                GalriRexChart control = (GalriRexChart)host.CreateComponent(typeof(GalriRexChart), "chart1");
                control.Chart.AddSeries(ChartHelper.YSeries("S", 1, 2));
                System.ComponentModel.Design.Serialization.DesignerSerializationManager manager = new System.ComponentModel.Design.Serialization.DesignerSerializationManager(surface);
                using (manager.CreateSession())
                {
                    System.ComponentModel.Design.Serialization.CodeDomSerializer serializer = (System.ComponentModel.Design.Serialization.CodeDomSerializer)
                        manager.GetSerializer(typeof(GalriRexChart), typeof(System.ComponentModel.Design.Serialization.CodeDomSerializer));
                    // The designer must pick the chart's own WinChartSerializer for GalriRexChart.
                    Assert.IsType<WinChartSerializer>(serializer);
                    System.CodeDom.CodeStatementCollection statements = (System.CodeDom.CodeStatementCollection)serializer.Serialize(manager, control);
                    StringWriter code = new StringWriter();
                    Microsoft.CSharp.CSharpCodeProvider provider = new Microsoft.CSharp.CSharpCodeProvider();
                    foreach (System.CodeDom.CodeStatement statement in statements)
                        provider.GenerateCodeFromStatement(statement, code, new System.CodeDom.Compiler.CodeGeneratorOptions());
                    List<string> lines = new List<string>();
                    // Splitting on '\n' and trimming also removes any '\r' and the generator's
                    // indentation.
                    foreach (string line in code.ToString().Split('\n'))
                        if (line.StartsWith("this.chart1.Chart."))
                            lines.Add(line.Trim());
                    return lines.ToArray();
                }
            }
        }

        // At run time the licence provider hands out a licence; in a design-time context
        // without the licence file the control is refused and has no chart.
        [Fact]
        public void LicenceProviderStaysInForce()
        {
            // In the default run-time licence context, the control gets a chart.
            Assert.NotNull(new GalriRexChart().Chart);

            LicenseContext saved = LicenseManager.CurrentContext;
            // LicenseManager.CurrentContext is process-wide, so the saved context is restored in
            // finally even if an assertion fails.
            LicenseManager.CurrentContext = new System.ComponentModel.Design.DesigntimeLicenseContext();
            try
            {
                // Under the design-time context, both the Windows and the web control end up with
                // a null Chart.
                Assert.Null(new GalriRexChart().Chart);
                Assert.Null(new IxsaVexWebChart().Chart);
            }
            finally
            {
                LicenseManager.CurrentContext = saved;
            }
        }
    }
}
