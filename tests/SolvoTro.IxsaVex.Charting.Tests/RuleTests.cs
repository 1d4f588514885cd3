using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Threading;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using SolvoTro.IxsaVex.Engine3D;
using SolvoTro.IxsaVex.SeriesData;
using Xunit;

namespace SolvoTro.IxsaVex.Charting.Tests
{
    public class RuleTests
    {
        // Axis scaling: the category X axis spans one slot per data point (plus the gap slot) and
        // puts each point in the middle of its slot; the value Y axis spans the data values.
        [Fact]
        public void CategoryAxisCountsSlotsAndValueAxisSpansTheValues()
        {
            Chart chart = ChartHelper.NewChart(ChartType.Bar2D, ChartHelper.YSeries("S", 3, 5, 12, 6, 4));
            AxisX x = chart.Grid.AxisX;
            AxisY y = chart.Grid.AxisY;

            Assert.Equal(0.0, x.GetActiveMinValue());
            Assert.Equal(5.0, x.GetActiveMaxValue());
            float slot = x.GetTickIntervalSpan();
            Assert.Equal(x.TransformPoint(0f) + slot, x.TransformPoint(1f), 2);
            Assert.Equal(x.TransformPointNoGapAlign(0.0) + slot / 2, x.TransformPoint(0f), 2);

            Assert.True(y.GetActiveMaxValue() >= 12.0);
            Assert.True(y.GetActiveMinValue() <= 3.0);
            Assert.True(y.TransformPoint(12.0) < y.TransformPoint(3.0), "larger values are higher on screen");
        }

        // Chart types: the helper made for every chart type, the horizontal 3D bars among them,
        // reports that type.
        [Fact]
        public void EveryChartTypeHelperReportsItsOwnType()
        {
            foreach (ChartType type in Enum.GetValues(typeof(ChartType)))
                if (ChartType.Unset != type)
                    Assert.Equal(type, ChartTypeBase.CreateChartType(type).GetChartType());
        }

        // Trend regressions: the polynomial fit, the power fit through logarithms and the
        // inverse fit through the product form recover the curves the data were made from.
        [Fact]
        public void TrendRegressionsRecoverTheirCurves()
        {
            Assert.Equal(new[] { 1.0, -2.0, 0.5 }, Fit(new TrendVariableOrderPolynomial(SeriesComponent.Y, 2), x => 1 - 2 * x + 0.5 * x * x), new RoundedComparer());
            Assert.Equal(new[] { 2.0, 3.0 }, Fit(new TrendPower(SeriesComponent.Y), x => 2 * Math.Pow(x, 3)), new RoundedComparer());
            Assert.Equal(new[] { 6.0, 2.0 }, Fit(new TrendInverseTwo(SeriesComponent.Y), x => 6 / (2 + x)), new RoundedComparer());

            // too few points for the degree: no coefficients, nothing drawn
            Chart chart = ChartHelper.NewChart(ChartType.Scatter2D, ChartHelper.YSeries("S", 1, 2));
            TrendVariableOrderPolynomial cubic = new TrendVariableOrderPolynomial(SeriesComponent.Y, 3);
            chart.GetSeriesDrawing(0).AddTrend(cubic);
            chart.RecalcLayout();
            Assert.Null(cubic.Coefficients);
        }

        private static double[] Fit(TrendVariableOrderPolynomial trend, Func<double, double> f)
        {
            Series s = new Series();
            double[] xs = { 1, 2, 3, 4, 5, 6 };
            double[] ys = new double[xs.Length];
            for (int i = 0; i < xs.Length; i++)
                ys[i] = f(xs[i]);
            s.BindComponent(SeriesComponent.X, ChartHelper.Memory(xs), "v");
            s.BindComponent(SeriesComponent.Y, ChartHelper.Memory(ys), "v");
            Chart chart = ChartHelper.NewChart(ChartType.Scatter2D, s);
            chart.GetSeriesDrawing(0).AddTrend(trend);
            chart.RecalcLayout();
            return trend.Coefficients;
        }

        private class RoundedComparer : System.Collections.Generic.IEqualityComparer<double>
        {
            public bool Equals(double a, double b) { return Math.Abs(a - b) < 1e-6; }
            public int GetHashCode(double a) { return 0; }
        }

        // 3D: the view from the front (theta 0, phi 0) keeps X right, Y up and Z towards the eye;
        // a box shows its front face and hides its back, and turning the view round (theta 180)
        // swaps them even after the faces were sorted once. Nearer figures sort after farther ones.
        [Fact]
        public void TransformAndDepthSortFollowTheView()
        {
            Transform3D front = new Transform3D(0, 0, 0, 0, 100, Projection.Axonometric);
            Pt3D p = new Pt3D(1, 2, 3);
            Pt3D v;
            front.TransformWC3DToVRC3D(ref p, out v);
            Assert.Equal(1f, v.X, 4);
            Assert.Equal(2f, v.Y, 4);
            Assert.Equal(3f, v.Z, 4);

            Rect3D box = new Rect3D(null, new Pt3D(0, 0, 0), 1, 1, 1);
            box.ResolveTransform(front);
            Assert.True(box.IsSurfaceFacingTowards(Surface.Front));
            Assert.False(box.IsSurfaceFacingTowards(Surface.Back));
            Assert.True(box.IsSurfaceFacingTowards(Surface.Right) == false && box.IsSurfaceFacingTowards(Surface.Left) == false);

            box.ResolveTransform(new Transform3D(180, 0, 0, 0, 100, Projection.Axonometric));
            Assert.True(box.IsSurfaceFacingTowards(Surface.Back));
            Assert.False(box.IsSurfaceFacingTowards(Surface.Front));

            Rect3D near = new Rect3D(null, new Pt3D(0, 0, 0), 1, 1, 1);
            Rect3D far = new Rect3D(null, new Pt3D(0, 0, 0), 1, 1, 1);
            near.TrackDistanceSquaredCop(1);
            far.TrackDistanceSquaredCop(9);
            ArrayList figures = new ArrayList { near, far };
            figures.Sort();
            Assert.Same(far, figures[0]);
        }

        // Hit testing: a point in a pie slice reports that slice's data point and value, a point
        // outside the pie reports no marker.
        [Fact]
        public void PieSliceHitReportsItsDataPoint()
        {
            Chart chart = ChartHelper.NewChart(ChartType.Pie2D, ChartHelper.YSeries("S", 1, 1, 2));
            ArrayList hits = new ArrayList();
            chart.ChartEventsToEnable.EnableMarkerMouseClickEvent = true;
            chart.MouseClickMarkerEvent += delegate(object s, MarkerMouseEventArgs e) { hits.Add(e); };
            AxisPie pie = chart.Grid.AxisPie;
            pie.StartPosition = PolarAxisPositionType.Right;
            pie.Direction = RotationDirection.Clockwise;
            chart.RecalcLayout();
            // the slices' outlines are made when they are painted
            using (Bitmap b = ChartHelper.Render(chart)) { }
            // the pie starts at 0 degrees and runs clockwise: slice 2 (half the pie) covers the top
            Rectangle grid = chart.Grid.Rectangle;
            Point centre = new Point(grid.X + grid.Width / 2, grid.Y + grid.Height / 2);
            Click(chart, new Point(centre.X, centre.Y - 40));
            Click(chart, new Point(grid.X + 2, grid.Y + 2));

            Assert.Single(hits);
            MarkerMouseEventArgs hit = (MarkerMouseEventArgs)hits[0];
            Assert.Equal(2, hit.DataPoint);
            Assert.Equal(2.0, hit.AxisValues.YValue);
            Assert.Same(chart.GetSeriesDrawing(0), hit.SeriesDrawing);
        }

        // Hit testing: a click with the chart and marker click events enabled but no handler
        // subscribed raises nothing and does not throw.
        [Fact]
        public void EnabledClickEventsWithoutHandlersDoNotThrow()
        {
            Chart chart = ChartHelper.NewChart(ChartType.Pie2D, ChartHelper.YSeries("S", 1, 1, 2));
            chart.ChartEventsToEnable.EnableChartMouseClickEvent = true;
            chart.ChartEventsToEnable.EnableMarkerMouseClickEvent = true;
            using (Bitmap b = ChartHelper.Render(chart)) { }
            Rectangle grid = chart.Grid.Rectangle;
            Click(chart, new Point(grid.X + grid.Width / 2, grid.Y + grid.Height / 2 - 40));
            Click(chart, new Point(grid.X + 2, grid.Y + 2));
        }

        private static void Click(Chart chart, Point p)
        {
            typeof(Chart).GetMethod("ctrlEvent_MouseUp", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
                .Invoke(chart, new object[] { chart, new System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, p.X, p.Y, 0) });
        }

        // Templates: a template whose chart type is unknown stops reading there and leaves the
        // chart as it was.
        [Fact]
        public void TemplateWithUnknownChartTypeLeavesTheChart()
        {
            Chart chart = ChartHelper.NewChart(ChartType.Bar2D, ChartHelper.YSeries("S", 1, 2));
            chart.ChartTitle.Text = "kept";
            string file = Path.Combine(Path.GetTempPath(), "ixsavex-bad-template.xml");
            File.WriteAllText(file, "<?xml version=\"1.0\"?><chart><chartType>Bar9D</chartType><width>1</width></chart>");
            chart.ReadTemplate(file, new TemplateFlags());
            File.Delete(file);
            Assert.Equal(ChartType.Bar2D, chart.ChartType);
            Assert.Equal("kept", chart.ChartTitle.Text);
            Assert.Equal(new Size(600, 400), chart.Size);
        }

        // Templates: numbers saved under a culture with a decimal comma read back the same under
        // one with a decimal point.
        [Fact]
        public void TemplateNumbersSurviveAChangeOfCulture()
        {
            CultureInfo culture = Thread.CurrentThread.CurrentCulture;
            string file = Path.Combine(Path.GetTempPath(), "ixsavex-culture-template.xml");
            Chart chart = ChartHelper.NewChart(ChartType.Bar2D, ChartHelper.YSeries("S", 1, 2));
            try
            {
                Thread.CurrentThread.CurrentCulture = new CultureInfo("de-DE");
                Chart source = ChartHelper.NewChart(ChartType.Bar2D, ChartHelper.YSeries("S", 3, 5));
                source.Grid.LimitLines.HighValue = 4.5;
                source.ChartTitle.TextFormat.Font = new Font("Arial", 10.5f);
                source.WriteTemplate(file, new TemplateFlags());
                Thread.CurrentThread.CurrentCulture = new CultureInfo("en-US");
                chart.ReadTemplate(file, new TemplateFlags());
            }
            finally
            {
                Thread.CurrentThread.CurrentCulture = culture;
                File.Delete(file);
            }
            Assert.Equal(4.5, chart.Grid.LimitLines.HighValue);
            Assert.Equal(10.5f, chart.ChartTitle.TextFormat.Font.Size);
        }

        // Templates: a template without a background image, read into a chart whose background
        // has one, clears the image and reads on.
        [Fact]
        public void TemplateWithoutImageClearsTheBackgroundImage()
        {
            string file = Path.Combine(Path.GetTempPath(), "ixsavex-plain-template.xml");
            string image = Path.Combine(Path.GetTempPath(), "ixsavex-background.png");
            Chart source = ChartHelper.NewChart(ChartType.Bar2D, ChartHelper.YSeries("S", 1, 2));
            source.ChartTitle.Text = "from template";
            source.WriteTemplate(file, new TemplateFlags());
            using (Bitmap b = new Bitmap(4, 4)) b.Save(image);

            Chart chart = ChartHelper.NewChart(ChartType.Bar2D, ChartHelper.YSeries("S", 1, 2));
            chart.Background.ImageFile = image;
            chart.ReadTemplate(file, new TemplateFlags());
            File.Delete(file);
            File.Delete(image);
            Assert.Equal("", chart.Background.ImageFile);
            Assert.Equal("from template", chart.ChartTitle.Text);
        }

        // Designer editors: the chart's property dialog edits the chart in place, so closing it
        // with the window's close box still tells the designer that the chart changed.
        [Fact]
        public void ChartEditorTellsTheDesignerWhenClosedByTheCloseBox()
        {
            IxsaVexWebChart web = new IxsaVexWebChart();
            EditorContext context = new EditorContext(web, TypeDescriptor.GetProperties(web)["Chart"]);
            System.Drawing.Design.UITypeEditor editor = (System.Drawing.Design.UITypeEditor)context.PropertyDescriptor.GetEditor(typeof(System.Drawing.Design.UITypeEditor));
            System.Windows.Forms.Timer closer = new System.Windows.Forms.Timer();
            closer.Interval = 200;
            closer.Tick += delegate
            {
                foreach (Form f in Application.OpenForms)
                    if (f is PropertyGridForm)
                    {
                        closer.Stop();
                        web.Chart.ChartTitle.Text = "edited";
                        f.Close();
                        return;
                    }
            };
            closer.Start();
            editor.EditValue(context, context, web.Chart);
            closer.Dispose();
            Assert.Equal("edited", web.Chart.ChartTitle.Text);
            Assert.Equal(1, context.Changed);
        }

        private class EditorContext : ITypeDescriptorContext, IWindowsFormsEditorService
        {
            private readonly object instance;
            private readonly PropertyDescriptor property;
            public int Changed;

            public EditorContext(object instance, PropertyDescriptor property)
            {
                this.instance = instance;
                this.property = property;
            }

            public IContainer Container { get { return null; } }
            public object Instance { get { return instance; } }
            public PropertyDescriptor PropertyDescriptor { get { return property; } }
            public bool OnComponentChanging() { return true; }
            public void OnComponentChanged() { Changed++; }
            public object GetService(Type serviceType) { return serviceType == typeof(IWindowsFormsEditorService) ? this : null; }
            public void CloseDropDown() { }
            public void DropDownControl(Control control) { }
            public DialogResult ShowDialog(Form dialog) { return dialog.ShowDialog(); }
        }
    }
}
