/*
 * Builds charts from in-memory numbers and turns them into bitmaps that tests can inspect by pixel
 * colour. Memory fills a data provider under the column "v". FullSeries and YSeries bind such
 * providers to series components, and NewChart adds the series and lays the chart out for 600x400.
 * Render exports that chart as a PNG and reloads it as a bitmap, which BluePixels and
 * MostUsedColour then classify pixel by pixel.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting.Tests
{
    /// <summary>
    /// Builds charts from in-memory data the way a caller of the library does, and reads back
    /// what was drawn.
    /// </summary>
    internal static class ChartHelper
    {
        public static MemoryDataProvider Memory(params double[] values)
        {
            MemoryDataProvider data = new MemoryDataProvider();
            // Each value is stored under the column "v" at its own index, so every binding below
            // names "v" as its column.
            for (int i = 0; i < values.Length; i++)
                data.SetValue("v", i, values[i]);
            return data;
        }

        /// <summary>
        /// A series with every component bound, so it fits any chart type.
        /// </summary>
        public static Series FullSeries(string name)
        {
            Series s = new Series();
            s.SeriesName = name;
            s.BindComponent(SeriesComponent.X, Memory(1, 2, 3, 4, 5), "v");
            s.BindComponent(SeriesComponent.Y, Memory(3, 5, 2, 6, 4), "v");
            s.BindComponent(SeriesComponent.Z, Memory(1, 2, 3, 4, 5), "v");
            s.BindComponent(SeriesComponent.Radius, Memory(1, 2, 3, 4, 5), "v");
            s.BindComponent(SeriesComponent.Angle, Memory(0, 60, 120, 180, 240), "v");
            s.BindComponent(SeriesComponent.High, Memory(6, 7, 8, 7, 6), "v");
            s.BindComponent(SeriesComponent.Low, Memory(1, 2, 3, 2, 1), "v");
            s.BindComponent(SeriesComponent.Open, Memory(2, 3, 4, 3, 2), "v");
            s.BindComponent(SeriesComponent.Close, Memory(5, 6, 7, 6, 5), "v");
            return s;
        }

        public static Series YSeries(string name, params double[] y)
        {
            Series s = new Series();
            s.SeriesName = name;
            s.BindComponent(SeriesComponent.Y, Memory(y), "v");
            return s;
        }

        public static Chart NewChart(ChartType type, params Series[] series)
        {
            Chart chart = new Chart();
            chart.ChartType = type;
            foreach (Series s in series)
                chart.AddSeries(s);
            chart.BestFitControlsInChart(new Size(600, 400));
            return chart;
        }

        public static Bitmap Render(Chart chart)
        {
            // The 1x1 bitmap only supplies the Graphics that Export takes; the chart image itself
            // is written to the stream.
            using (Bitmap dpi = new Bitmap(1, 1))
            using (Graphics g = Graphics.FromImage(dpi))
            using (MemoryStream stream = new MemoryStream())
            {
                chart.Export(g, stream, ImageFormat.Png);
                stream.Position = 0;
                // A Bitmap read from a stream needs that stream for its lifetime, so it is copied
                // into a new Bitmap that outlives the disposed MemoryStream.
                return new Bitmap(new Bitmap(stream));
            }
        }

        /// <summary>
        /// Pixels of the first series' colour (blue, shaded or not).
        /// </summary>
        public static int BluePixels(Bitmap bmp)
        {
            int count = 0;
            for (int y = 0; y < bmp.Height; y++)
                for (int x = 0; x < bmp.Width; x++)
                {
                    Color c = bmp.GetPixel(x, y);
                    // Blue must beat both red and green by more than 50: (30, 30, 200) counts, but
                    // (100, 100, 140) does not.
                    if (c.B > c.R + 50 && c.B > c.G + 50)
                        count++;
                }
            return count;
        }

        /// <summary>
        /// The colour most pixels of the area have, greys (background, outlines, text) left out;
        /// Color.Empty where there is none.
        /// </summary>
        public static Color MostUsedColour(Bitmap bmp, Rectangle area)
        {
            Dictionary<int, int> counts = new Dictionary<int, int>();
            for (int y = area.Top; y < area.Bottom; y++)
                for (int x = area.Left; x < area.Right; x++)
                {
                    Color c = bmp.GetPixel(x, y);
                    // The gap between the strongest and weakest channel must exceed 60, so grey
                    // (128, 128, 128) with a gap of 0 is skipped, while (200, 40, 40) with a gap
                    // of 160 is counted.
                    if (Math.Max(c.R, Math.Max(c.G, c.B)) - Math.Min(c.R, Math.Min(c.G, c.B)) > 60)
                        counts[c.ToArgb()] = (counts.TryGetValue(c.ToArgb(), out int n) ? n : 0) + 1;
                }
            // Stays Color.Empty when no pixel in the area passes the grey filter, which callers
            // test with IsEmpty.
            Color most = Color.Empty;
            foreach (KeyValuePair<int, int> kv in counts)
                if (most.IsEmpty || kv.Value > counts[most.ToArgb()])
                    most = Color.FromArgb(kv.Key);
            return most;
        }
    }
}
