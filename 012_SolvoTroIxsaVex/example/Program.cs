// Short example of the charting library: a form holding a GalriRexChart with two bar series,
// and the same chart exported to a PNG file (first argument, default chart.png).
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Windows.Forms;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.SeriesData;

namespace IxsaVexExample
{
	static class Program
	{
		static Series MakeSeries(string name, params double[] values)
		{
			MemoryDataProvider data = new MemoryDataProvider();
			for (int i = 0; i < values.Length; i++)
				data.SetValue("y", i, values[i]);
			Series series = new Series();
			series.SeriesName = name;
			series.BindComponent(SeriesComponent.Y, data, "y");
			return series;
		}

		[STAThread]
		static void Main(string[] args)
		{
			Form form = new Form();
			form.Text = "IxsaVex chart example";
			form.ClientSize = new Size(640, 440);
			GalriRexChart chartControl = new GalriRexChart();
			chartControl.Size = form.ClientSize;
			chartControl.Dock = DockStyle.Fill;
			form.Controls.Add(chartControl);

			Chart chart = chartControl.Chart;
			chart.RemoveAllSeries();
			chart.AddSeries(MakeSeries("North", 3, 5, 2, 6, 4));
			chart.AddSeries(MakeSeries("South", 4, 3, 5, 2, 6));
			chart.ChartTitle.Text = "Quarterly units";
			chart.ReconcileAndRecalcAll();

			using (Graphics g = form.CreateGraphics())
				chart.Export(g, args.Length > 0 ? args[0] : "chart.png", ImageFormat.Png);

			Application.Run(form);
		}
	}
}
