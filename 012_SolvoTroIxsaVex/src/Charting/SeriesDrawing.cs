/*
 * Holds one series' drawing settings next to the series itself, and derives per-point values from
 * them: which points are in range, which fill and colour a point gets, and error statistics.
 * Setters of drawing settings raise a change event. MaxDataPoints bounds every range and
 * visibility check, so it must be set before range, error or trend calculations. Trends are kept
 * here, get a back-reference when added, are recalculated over the clamped range and are asked for
 * their drawing objects. The template XML writes and reads a subset of the settings in one fixed
 * order.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Xml;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Wraps one Series with the settings it is drawn with: marker type and fill, lines, symbols,
	/// labels, pie and candlestick settings, error values and trends. The chart type helper sets
	/// MaxDataPoints and IsReconciled when the data is reconciled with the chart type.
	/// </summary>
	[CLSCompliant(true)]
	public class SeriesDrawing : PropertyObject
	{
		#region PropertyFields
		/// <summary>
		/// The data being drawn; SeriesName and every component lookup go through this reference.
		/// </summary>
		internal Series series = null;
		internal ChartTypeBase chartTypeHelper = null;
		internal bool propIsReconciled = false;
		/// <summary>
		/// Exclusive upper bound on data point indices for the range and visibility checks; while
		/// it is 0, every range comes out empty.
		/// </summary>
		internal int propMaxDataPoints = 0;
		internal MarkerType propMarkerType = MarkerType.CurChartType;
		internal Background propMarkerFill = new Background(0, Color.Blue);
		internal Line propMarkerLine = new Line(Color.Blue, 2);
		internal Line propMarkerOutline = new Line(Color.Black, 1);
		internal bool propMarkerOutlineEnabled = true;
		internal TextPainter propMarkerLabelProperties = new TextPainter();
		internal int propMarkerLabelGap = 2;
		internal Symbol propSymbol = new Symbol();
		internal bool propSymbolsOn = false;
		internal bool propLinesOn = true;
		internal bool propSticksOn = false;
		internal bool propMarkerLabelsOn = false;
		internal bool propMapToXPrime = false;
		internal bool propMapToYPrime = false;
		internal string propImageMapUrl = "";
		internal string propImageMapExtraString = "";
		internal PieLabelLocation propPieLabelLocation = PieLabelLocation.Inside;
		internal PieUnits propPieUnits = PieUnits.Percent;
		internal int propPieSize = 90;
		internal int propPieExplodePercent = 0;
		internal int propDoughnutThickness = 100;
		internal float propPieLabelThreshold = 0;
		internal float propPieLabelLineLength = 10;
		internal int propCandleStickBoxWidth = 10;
		internal int propTickWidthLow = 0;
		internal int propTickWidthHigh = 0;
		internal int propTickWidthOpen = 5;
		internal int propTickWidthClose = 5;
		internal Color propColorCloseHigher = Color.White;
		internal Color propColorCloseLower = Color.Black;
		/// <summary>
		/// Fills given to single data points, by data point index.
		/// </summary>
		internal Hashtable dataPointFills = new Hashtable();
		/// <summary>
		/// Trends calculated over this series, in the order they were added.
		/// </summary>
		internal ArrayList trends = new ArrayList();
		/// <summary>
		/// Results of the last error calculations; each is 0 until computed and again after
		/// ClearAllErrorValues.
		/// </summary>
		internal double standardErrorX = 0;
		internal double standardErrorY = 0;
		internal double standardDeviationErrorX = 0;
		internal double standardDeviationErrorY = 0;
		#endregion

		#region Constructors
		/// <summary>
		/// Chains to the other constructor with a new Series, so the series reference is set from
		/// the start.
		/// </summary>
		public SeriesDrawing() : this(new Series())
		{
		}

		public SeriesDrawing(Series series)
		{
			this.series = series;
		}
		#endregion

		#region PublicProperties
		[Browsable(false)]
		public bool IsReconciled
		{
			// Set by the chart type helper and read by SeriesDrawingCollection to count and pick
			// reconciled series; setting it raises no event.
			get{return propIsReconciled;}
			set{propIsReconciled = value;}
		}

		/// <summary>
		/// The number of data points the chart type found in the series.
		/// </summary>
		[Browsable(false)]
		public int MaxDataPoints
		{
			get{return propMaxDataPoints;}
			set{propMaxDataPoints = value;}
		}

		public string SeriesName
		{
			get{return series.SeriesName;}
			// The name is stored in the wrapped series, not here; the change event is raised after
			// it is stored.
			set{series.SeriesName = value; FireChangedEvent();}
		}

		public MarkerType MarkerType
		{
			get{return propMarkerType;}
			set{propMarkerType = value; FireChangedEvent();}
		}

		public Background MarkerFill
		{
			get{return propMarkerFill;}
			set{propMarkerFill = value; FireChangedEvent();}
		}

		public Line MarkerLine
		{
			get{return propMarkerLine;}
			set{propMarkerLine = value; FireChangedEvent();}
		}

		public Line MarkerOutline
		{
			get{return propMarkerOutline;}
			set{propMarkerOutline = value; FireChangedEvent();}
		}

		public bool MarkerOutlineEnabled
		{
			get{return propMarkerOutlineEnabled;}
			set{propMarkerOutlineEnabled = value; FireChangedEvent();}
		}

		public TextPainter MarkerLabelProperties
		{
			get{return propMarkerLabelProperties;}
			set{propMarkerLabelProperties = value; FireChangedEvent();}
		}

		public int MarkerLabelGap
		{
			get{return propMarkerLabelGap;}
			set{propMarkerLabelGap = value; FireChangedEvent();}
		}

		public Symbol Symbol
		{
			get{return propSymbol;}
			set{propSymbol = value; FireChangedEvent();}
		}

		public bool SymbolsOn
		{
			get{return propSymbolsOn;}
			set{propSymbolsOn = value; FireChangedEvent();}
		}

		public bool LinesOn
		{
			get{return propLinesOn;}
			set{propLinesOn = value; FireChangedEvent();}
		}

		public bool SticksOn
		{
			get{return propSticksOn;}
			set{propSticksOn = value; FireChangedEvent();}
		}

		public bool MarkerLabelsOn
		{
			get{return propMarkerLabelsOn;}
			set{propMarkerLabelsOn = value; FireChangedEvent();}
		}

		public bool MapToXPrime
		{
			get{return propMapToXPrime;}
			set{propMapToXPrime = value; FireChangedEvent();}
		}

		public bool MapToYPrime
		{
			get{return propMapToYPrime;}
			set{propMapToYPrime = value; FireChangedEvent();}
		}

		public string ImageMapUrl
		{
			get{return propImageMapUrl;}
			// This setter and the one below raise no change event, unlike the drawing settings
			// around them.
			set{propImageMapUrl = value;}
		}

		public string ImageMapExtraString
		{
			get{return propImageMapExtraString;}
			set{propImageMapExtraString = value;}
		}

		public PieLabelLocation PieLabelLocation
		{
			get{return propPieLabelLocation;}
			set{propPieLabelLocation = value; FireChangedEvent();}
		}

		public PieUnits PieUnits
		{
			get{return propPieUnits;}
			set{propPieUnits = value; FireChangedEvent();}
		}

		/// <summary>
		/// The pie's diameter in percent of the smaller side of the grid.
		/// </summary>
		public int PieSize
		{
			get{return propPieSize;}
			set{propPieSize = value; FireChangedEvent();}
		}

		public int PieExplodePercent
		{
			get{return propPieExplodePercent;}
			set{propPieExplodePercent = value; FireChangedEvent();}
		}

		/// <summary>
		/// The ring's thickness in percent of the radius; 100 is a full pie.
		/// </summary>
		public int DoughnutThickness
		{
			get{return propDoughnutThickness;}
			set{propDoughnutThickness = value; FireChangedEvent();}
		}

		/// <summary>
		/// Slices of at most this percent of the pie get their label outside.
		/// </summary>
		public float PieLabelThreshold
		{
			get{return propPieLabelThreshold;}
			set{propPieLabelThreshold = value; FireChangedEvent();}
		}

		public float PieLabelLineLength
		{
			get{return propPieLabelLineLength;}
			set{propPieLabelLineLength = value; FireChangedEvent();}
		}

		public int CandleStickBoxWidth
		{
			get{return propCandleStickBoxWidth;}
			set{propCandleStickBoxWidth = value; FireChangedEvent();}
		}

		public int TickWidthLow
		{
			get{return propTickWidthLow;}
			set{propTickWidthLow = value; FireChangedEvent();}
		}

		public int TickWidthHigh
		{
			get{return propTickWidthHigh;}
			set{propTickWidthHigh = value; FireChangedEvent();}
		}

		public int TickWidthOpen
		{
			get{return propTickWidthOpen;}
			set{propTickWidthOpen = value; FireChangedEvent();}
		}

		public int TickWidthClose
		{
			get{return propTickWidthClose;}
			set{propTickWidthClose = value; FireChangedEvent();}
		}

		public Color ColorCloseHigher
		{
			get{return propColorCloseHigher;}
			set{propColorCloseHigher = value; FireChangedEvent();}
		}

		public Color ColorCloseLower
		{
			get{return propColorCloseLower;}
			set{propColorCloseLower = value; FireChangedEvent();}
		}
		#endregion

		#region Methods
		public Series GetSeries()
		{
			return series;
		}

		internal void SetChartTypeHelper(ChartTypeBase helper)
		{
			chartTypeHelper = helper;
		}

		public bool IsDataPointVisible(int dataPoint)
		{
			// Valid indices run from 0 to MaxDataPoints - 1; with MaxDataPoints 5, index 5 or -1
			// is not visible.
			return dataPoint >= 0 && dataPoint < propMaxDataPoints;
		}

		/// <summary>
		/// Same rules as ChartTypeBase.CalcDataPointRange over this series' points.
		/// </summary>
		public void CalcDataPointRange(int startDataPoint, int endDataPoint, out int startAt, out int endAt, out int totalPoints)
		{
			// Negative or reversed bounds mean the whole series: with MaxDataPoints 10, either
			// (-1, 4) or (6, 2) gives 0 to 9, which is 10 points.
			if ((startDataPoint < 0) || (endDataPoint < 0) || (endDataPoint < startDataPoint))
			{
				startAt = 0;
				endAt = propMaxDataPoints - 1;
			}
			else
			{
				startAt = startDataPoint;
				// Only the end is clamped: (3, 20) with 10 points gives 3 to 9, which is 7 points.
				// A start past the data gives a negative count, and loops over such a range run
				// zero times.
				endAt = Math.Min(endDataPoint, propMaxDataPoints - 1);
			}
			totalPoints = endAt - startAt + 1;
		}

		public bool GetDataPointMarkerFillSpecified(int dataPoint)
		{
			// True only for points given a fill of their own; Marker2DPie uses this to choose
			// between that fill and a default colour.
			return dataPointFills.Contains(dataPoint);
		}

		public Background GetDataPointMarkerFill(int dataPoint)
		{
			Background fill = (Background)dataPointFills[dataPoint];
			// A Hashtable returns null for a missing key, so points without a fill of their own
			// get the series' MarkerFill.
			return (fill != null) ? fill : propMarkerFill;
		}

		public Color GetDataPointColor(int dataPoint, bool shaded)
		{
			Color c = GetDataPointMarkerFill(dataPoint).Color;
			// With shaded set, DefaultColors supplies the shadow colour derived from the point's
			// own colour.
			return shaded ? DefaultColors.GetShadowColor(c) : c;
		}

		/// <summary>
		/// The colour that stands for the series: the line colour for line-like markers, else the fill colour.
		/// </summary>
		public Color GetMarkersPrimaryColor()
		{
			// Line, Stick and Polar markers return the line colour; every other type, CurChartType
			// included, returns the fill colour.
			if (MarkerType.Line == propMarkerType || MarkerType.Stick == propMarkerType || MarkerType.Polar == propMarkerType)
			{
				return propMarkerLine.Color;
			}
			return propMarkerFill.Color;
		}

		/// <summary>
		/// The text of the series' Label component at the data point, or null when it has none.
		/// </summary>
		public object GetUserMarkerLabel(int dataPoint)
		{
			// A series without a Label component yields null instead of being asked for a label it
			// lacks.
			if (series.HasComponent(SeriesComponent.Label))
			{
				return series.GetLabel(SeriesComponent.Label, dataPoint);
			}
			return null;
		}

		/// <summary>
		/// No per data point url is kept; the series' ImageMapUrl applies.
		/// </summary>
		public object GetUserMarkerUrl(int dataPoint)
		{
			return null;
		}

		/// <summary>
		/// No per data point extra string is kept; the series' ImageMapExtraString applies.
		/// </summary>
		public object GetUserMarkerExtraString(int dataPoint)
		{
			return null;
		}
		#endregion

		#region Error values
		public void ClearAllErrorValues()
		{
			standardErrorX = standardErrorY = 0;
			standardDeviationErrorX = standardDeviationErrorY = 0;
		}

		/// <summary>
		/// The sample standard deviation of the component over the visible points in the range,
		/// and their count; 0 when the series lacks the component or has fewer than two points.
		/// </summary>
		private double StandardDeviation(SeriesComponent comp, int startDataPoint, int endDataPoint, out int count)
		{
			count = 0;
			if (!series.HasComponent(comp))
			{
				return 0;
			}
			int startAt, endAt, total;
			CalcDataPointRange(startDataPoint, endDataPoint, out startAt, out endAt, out total);
			// One pass keeps the sum and the sum of squares; for the values 2, 4 and 6 these are
			// 12 and 56, with a count of 3.
			double sum = 0, sumSq = 0;
			for (int i = startAt; i <= endAt; i++)
			{
				// Only indices inside 0 to MaxDataPoints - 1 are read and counted, and count
				// reports how many were.
				if (IsDataPointVisible(i))
				{
					double v = series.GetValue(comp, i);
					sum += v;
					sumSq += v * v;
					count++;
				}
			}
			// The sample formula divides by count - 1, so zero points or one point have no spread
			// and yield 0.
			if (count < 2)
			{
				return 0;
			}
			// For 2, 4 and 6 this is (56 - 144 / 3) / 2 = 4, so the deviation is 2; Math.Max stops
			// a tiny negative variance from rounding from reaching Math.Sqrt, which would give
			// NaN.
			double variance = (sumSq - sum * sum / count) / (count - 1);
			return Math.Sqrt(Math.Max(variance, 0));
		}

		public void GenerateStandardError(SeriesComponent comp, ChartTypeBase helper, int startDataPoint, int endDataPoint)
		{
			int count;
			double sd = StandardDeviation(comp, startDataPoint, endDataPoint, out count);
			// The standard error is the deviation over the square root of the count: 2 / sqrt(3)
			// is about 1.155 for 2, 4 and 6. With no counted points it is 0.
			double se = (count > 0) ? sd / Math.Sqrt(count) : 0;
			// X goes to the X slot; any other component, not only Y, is stored as the Y value.
			if (SeriesComponent.X == comp)
				standardErrorX = se;
			else
				standardErrorY = se;
		}

		public void GenerateStandardDeviationError(SeriesComponent comp, ChartTypeBase helper, int startDataPoint, int endDataPoint)
		{
			int count;
			double sd = StandardDeviation(comp, startDataPoint, endDataPoint, out count);
			if (SeriesComponent.X == comp)
				standardDeviationErrorX = sd;
			else
				standardDeviationErrorY = sd;
		}

		public double GetStandardErrorX() { return standardErrorX; }
		public double GetStandardErrorY() { return standardErrorY; }
		public double GetStandardDeviationErrorX() { return standardDeviationErrorX; }
		public double GetStandardDeviationErrorY() { return standardDeviationErrorY; }
		#endregion

		#region Trends
		/// <summary>
		/// Adds a trend calculated over this series; returns its index.
		/// </summary>
		public int AddTrend(TrendBase trend)
		{
			// The trend is tied to this series before it is listed; ArrayList.Add returns the new
			// element's index, which is passed back to the caller.
			trend.seriesDrawing = this;
			int index = trends.Add(trend);
			FireChangedEvent();
			return index;
		}

		/// <summary>
		/// Recalculates every trend over the plotted range.
		/// </summary>
		internal void VerifyTrendObjCalulations(int startDataPoint, int endDataPoint, AxisMode mode)
		{
			int startAt, endAt, total;
			// Trends get the same clamped range as the error statistics, so negative or reversed
			// bounds recalculate them over the whole series.
			CalcDataPointRange(startDataPoint, endDataPoint, out startAt, out endAt, out total);
			foreach (TrendBase trend in trends)
			{
				trend.RecalcTrendIfNeeded(startAt, endAt, true);
			}
		}

		internal void GenerateTrendDrawingObjects(ArrayList visObjList, AxisX xAxis, AxisY yAxis)
		{
			foreach (TrendBase trend in trends)
			{
				// Each trend appends its own objects to the shared list, in the order the trends
				// were added.
				trend.GenerateDrawingObjects(visObjList, xAxis, yAxis);
			}
		}
		#endregion

		#region Serialization
		/// <summary>
		/// Only these settings are written. The element order here is the order
		/// SerializeFromElement reads them in, so the two must change together.
		/// </summary>
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			try
			{
				writer.WriteElementString("seriesName", SeriesName);
				writer.WriteElementString("markerType", propMarkerType.ToString());
				// A bool's ToString gives "True" or "False", which Convert.ToBoolean reads back.
				writer.WriteElementString("linesOn", propLinesOn.ToString());
				writer.WriteElementString("symbolsOn", propSymbolsOn.ToString());
				writer.WriteElementString("sticksOn", propSticksOn.ToString());
				writer.WriteElementString("markerLabelsOn", propMarkerLabelsOn.ToString());
				writer.WriteElementString("markerOutlineEnabled", propMarkerOutlineEnabled.ToString());
				writer.WriteElementString("mapToXPrime", propMapToXPrime.ToString());
				writer.WriteElementString("mapToYPrime", propMapToYPrime.ToString());
				writer.WriteElementString("pieLabelLocation", propPieLabelLocation.ToString());
				writer.WriteElementString("pieUnits", propPieUnits.ToString());
				MarkerFill.SerializeToTemplate(writer, flags, "markerFill");
				MarkerLine.SerializeToTemplate(writer, flags, "markerLine");
				MarkerOutline.SerializeToTemplate(writer, flags, "markerOutline");
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// ReadElementString reads elements one after another, so a missing or renamed element
		/// throws; the catch then ends reading, and the values applied before it are kept.
		/// </summary>
		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			try
			{
				SeriesName = reader.ReadElementString("seriesName");
				// Enum names are matched ignoring case, and each setter raises a change event as
				// its value is applied.
				MarkerType = (MarkerType)Enum.Parse(typeof(MarkerType), reader.ReadElementString("markerType"), true);
				LinesOn = Convert.ToBoolean(reader.ReadElementString("linesOn"));
				SymbolsOn = Convert.ToBoolean(reader.ReadElementString("symbolsOn"));
				SticksOn = Convert.ToBoolean(reader.ReadElementString("sticksOn"));
				MarkerLabelsOn = Convert.ToBoolean(reader.ReadElementString("markerLabelsOn"));
				MarkerOutlineEnabled = Convert.ToBoolean(reader.ReadElementString("markerOutlineEnabled"));
				MapToXPrime = Convert.ToBoolean(reader.ReadElementString("mapToXPrime"));
				MapToYPrime = Convert.ToBoolean(reader.ReadElementString("mapToYPrime"));
				PieLabelLocation = (PieLabelLocation)Enum.Parse(typeof(PieLabelLocation), reader.ReadElementString("pieLabelLocation"), true);
				PieUnits = (PieUnits)Enum.Parse(typeof(PieUnits), reader.ReadElementString("pieUnits"), true);
				MarkerFill.SerializeFromTemplate(reader, flags, "markerFill");
				MarkerLine.SerializeFromTemplate(reader, flags, "markerLine");
				MarkerOutline.SerializeFromTemplate(reader, flags, "markerOutline");
			}
			catch (Exception)
			{
			}
		}

		public override string ToString()
		{
			return SeriesName;
		}
		#endregion
	}
}
