/*
 * Provides the shared behaviour of 2D category chart types that mix bar, line, scatter, area and
 * stick series on one grid. ReconcileSeriesDrawingProperties first snaps each series to an
 * accepted marker type and sets its line, symbol and stick flags, and ReconcileAxisProperties
 * makes X axes horizontal and Y axes vertical. GenerateGridDrawingObjects then optionally builds a
 * Pareto sort order on the X axis, buckets reconciled series by marker type and creates one series
 * marker per series. The markers are appended to the visual object list in the order areas, bars,
 * lines and sticks, then scatter. Subclasses can take over whole area or bar lists through the two
 * Handle hooks and choose horizontal bars through the protected flag.
 */
using System;
using System.Collections;
using System.Drawing.Drawing2D;

using SolvoTro.IxsaVex;
using SolvoTro.IxsaVex.Charting;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// ChartTypeCommon2DCategory charttype : Line chart - Area chart ...
	/// </summary>
	[CLSCompliant(true)]
	internal class ChartTypeCommon2DCategory : ChartType2DLinear
	{
		/// <summary>
		/// Selects SeriesMarker2DBarHorz instead of SeriesMarker2DBar in CreateBarSeriesMarker;
		/// nothing in this class sets it to true.
		/// </summary>
		protected bool isHorizontalTypeChart = false;

		public ChartTypeCommon2DCategory()
		{
		}
		
		/// <summary>
		/// Accepts the chart's own type and the five marker kinds this class draws; any other type
		/// returns false.
		/// </summary>
		public override bool CanMarkerCoexist(MarkerType markerType)
		{
			bool bReturn = false;

			switch (markerType)
			{
				case MarkerType.CurChartType:
				case MarkerType.Bar:
				case MarkerType.Line:
				case MarkerType.Scatter:
				case MarkerType.Area:
				case MarkerType.Stick:

				{
					bReturn = true;
					break;
				}

				default:
				{
					break;
				}
			}//switch

			return bReturn;
		}
		
		public override void GenerateGridDrawingObjects(Grid grid, SeriesDrawingCollection seriesDrawingList, Hashtable axisMap, ArrayList visualGridObjList, int startDataPoint, int endDataPoint)
		{
			// The X axis must be in axisMap, since this cast and call sit outside any try block;
			// clearing first means a chart without Pareto sorting keeps no sort order from an
			// earlier generation.
			AxisX axisX = (AxisX) axisMap[AxisTypes.X];
			axisX.ClearSortedDataPoints ();

			//Sort Data Points Desc based of Y values
			if (axisX.IsPareto)
			{
				// Sorting needs index mode and at least one series; only the first series' Y
				// values decide the order, over the range clipped to that series' MaxDataPoints.
				if ((AxisMode.Index == axisX.AxisMode) && (seriesDrawingList.Count > 0))
				{
					int iFirstDataPoint = 0, iLastDatapoint = 0, iDataPointCout = 0;

					{
						int maxDataPoints = seriesDrawingList.GetSeriesDrawing(0).MaxDataPoints;
						int tempFirstDataPoint = startDataPoint;
						int tempEndDataPoint = endDataPoint;
						int tempMaxDataPoints = maxDataPoints;
						int tempDataPointCount = 0;

						CalcDataPointRange(tempFirstDataPoint, tempEndDataPoint, tempMaxDataPoints, out iFirstDataPoint, out iLastDatapoint, out tempDataPointCount);

						int[] sortedDataPoints = null;
						DataPointSorter myDataPointSorter = new DataPointSorter ();

						sortedDataPoints = myDataPointSorter.Sort(seriesDrawingList.GetSeriesDrawing(0).GetSeries(), SeriesComponent.Y, iFirstDataPoint, iLastDatapoint);		

						// The order is stored on the X axis together with the range start it was
						// built from.
						axisX.SetSortedDataPoints (sortedDataPoints, iFirstDataPoint);
					}

				}
			}//if (axisX.IsPareto)

			ArrayList lstSeriesDrawingAreaSeriesMarker = new ArrayList();
			ArrayList lstSeriesDrawingBarSeriesMarker  = new ArrayList();
			ArrayList lstSeriesDrawingIntermediate     = new ArrayList();
			ArrayList lstSeriesDrawingScatterSeriesMarker = new ArrayList();

			try
			{
				foreach (SeriesDrawing seriesDrawing in seriesDrawingList)
				{
					if (seriesDrawing.IsReconciled)
					{
						// CurChartType is resolved to the default marker before bucketing; a type
						// not matched below, such as Range or Bubble, lands in no list and gets no
						// drawing object.
						MarkerType markerType = seriesDrawing.MarkerType;
						if (MarkerType.CurChartType == markerType)
						{
							markerType = GetDefaultMarkerType();
						}
						
						switch (markerType)
						{
							case MarkerType.Area:
							{
								//Build Area Series
								lstSeriesDrawingAreaSeriesMarker.Add (seriesDrawing);
								break;
							}
							case MarkerType.Bar:
							{
								lstSeriesDrawingBarSeriesMarker.Add (seriesDrawing);
								break;
							}
							case MarkerType.Line:
							case MarkerType.Stick:
							{
								//Line - Stick series
								lstSeriesDrawingIntermediate.Add(seriesDrawing);
								break;
							}
							case MarkerType.Scatter:
							{
								lstSeriesDrawingScatterSeriesMarker.Add (seriesDrawing);
								break;
							}
						}//switch
					}//seriesDrawing.IsReconciled
				}//foreach
			}
			catch (Exception) {}

			try
			{
				//GenerateDrawingObjects for AreaSeriesMarkers
				int nth = 1;

				// When the hook returns true it has handled the whole area list and the per-series
				// loop is skipped; nth is 1-based and paired with the list count.
				if (!this.HandleAreaSeriesList(grid, lstSeriesDrawingAreaSeriesMarker, axisMap, visualGridObjList, startDataPoint, endDataPoint))
				{
					foreach(SeriesDrawing seriesDrawing in lstSeriesDrawingAreaSeriesMarker)
					{
						GenerateGridDrawingObjectForSeries (grid, axisMap, visualGridObjList, seriesDrawing, nth, lstSeriesDrawingAreaSeriesMarker.Count, startDataPoint, endDataPoint);
						nth ++;
					}//foreach
				}//if (!this.HandleAreaSeriesList(grid, lstSeriesDrawingAreaSeriesMarker, axisMap, visualGridObjList, startDataPoint, endDataPoint))

				//GenerateDrawingObjects for BarSeriesMarkers
				if (!this.HandleBarSeriesList(grid, lstSeriesDrawingBarSeriesMarker, axisMap, visualGridObjList, startDataPoint, endDataPoint))
				{
					//If overlap and overlapped first on bottom not set, draw them in reverse order, thus, first bar drawn
					//on bottom (last)
					AxisX axisXBar = (AxisX) axisMap[AxisTypes.X];
					// With overlapping bars and the first not on top, the list is walked backwards
					// while nth counts down, so each series keeps the nth it would have going
					// forwards but is appended in reverse; for 3 bars the calls are (index 2, nth
					// 3), (1, 2), (0, 1). Only this path goes through
					// GenerateBarGridDrawingObjectForSeries.
					if (axisXBar.BarOverlap != 0 && !axisXBar.IsOverlappedFirstOnTop)
					{
						nth = lstSeriesDrawingBarSeriesMarker.Count;
					
						for (int bar = lstSeriesDrawingBarSeriesMarker.Count - 1; bar >= 0; bar --)
						{
							SeriesDrawing seriesDrawing = (SeriesDrawing) lstSeriesDrawingBarSeriesMarker[bar];

							GenerateBarGridDrawingObjectForSeries (grid, axisMap, visualGridObjList, seriesDrawing, nth, lstSeriesDrawingBarSeriesMarker.Count, startDataPoint, endDataPoint);
							nth --;
						}//foreach
					}
					else
					{
						nth = 1;
						foreach(SeriesDrawing seriesDrawing in lstSeriesDrawingBarSeriesMarker)
						{
							GenerateGridDrawingObjectForSeries (grid, axisMap, visualGridObjList, seriesDrawing, nth, lstSeriesDrawingBarSeriesMarker.Count, startDataPoint, endDataPoint);
							nth ++;
						}//foreach
					}
				}//if (!this.HandleBarSeriesList(grid, lstSeriesDrawingBarSeriesMarker, axisMap, visualGridObjList, startDataPoint, endDataPoint))

				//GenerateDrawingObjects for IntermediateSeriesMarkers
				nth = 1;

				foreach (SeriesDrawing seriesDrawing in lstSeriesDrawingIntermediate)
				{
					GenerateGridDrawingObjectForSeries (grid, axisMap, visualGridObjList, seriesDrawing, nth, lstSeriesDrawingIntermediate.Count, startDataPoint, endDataPoint);
					nth ++;
				}//foreach

				//GenerateDrawingObjects for ScatterSeriesMarkers
				nth = 1;

				foreach (SeriesDrawing seriesDrawing in lstSeriesDrawingScatterSeriesMarker)
				{
					GenerateGridDrawingObjectForSeries (grid, axisMap, visualGridObjList, seriesDrawing, nth, lstSeriesDrawingScatterSeriesMarker.Count, startDataPoint, endDataPoint);
					nth ++;
				}//foreach
			}//try
			catch (Exception) {}

		}

		/// <summary>
		/// Hook for the reverse-order bar path; by default it does the same as
		/// GenerateGridDrawingObjectForSeries.
		/// </summary>
		protected virtual void GenerateBarGridDrawingObjectForSeries(Grid grid, 
			Hashtable axisMap,
			ArrayList visualGridObjList, 
			SeriesDrawing seriesDrawing,
			int nthSeries, 
			int totalSeries,
			int startDataPoint,
			int endDataPoint)
		{
			GenerateGridDrawingObjectForSeries(grid, axisMap, visualGridObjList, seriesDrawing, nthSeries, totalSeries, startDataPoint, endDataPoint);
		}

		protected virtual void GenerateGridDrawingObjectForSeries(Grid grid, 
			Hashtable axisMap,
			ArrayList visualGridObjList, 
			SeriesDrawing seriesDrawing,
			int nthSeries, 
			int totalSeries,
			int startDataPoint,
			int endDataPoint)
		{
			try
			{
				// A marker type missing from the switch leaves seriesMarker null, so nothing is
				// added; if construction or GenerateDrawingObjects throws, the exception is
				// discarded and the series is not added.
				MarkerType markerType = seriesDrawing.MarkerType;
				if (MarkerType.CurChartType == markerType)
				{
					markerType = GetDefaultMarkerType();
				}

				SeriesMarkerBase seriesMarker = null;

				switch (markerType)
				{
					case MarkerType.Area:
						seriesMarker = new SeriesMarker2DArea(grid,seriesDrawing, axisMap);
						break;

					case MarkerType.Bar:
						seriesMarker = CreateBarSeriesMarker(grid, seriesDrawing, axisMap, nthSeries, totalSeries);
						break;

					case MarkerType.Line:
						seriesMarker = new SeriesMarker2DLine(grid, seriesDrawing, axisMap);
						break;

					case MarkerType.Scatter:
						seriesMarker = new SeriesMarker2DScatter(grid, seriesDrawing, axisMap);
						break;

					case MarkerType.Stick:
						seriesMarker = new SeriesMarker2DStick(grid, seriesDrawing, axisMap);
						break;
				}//switch

				if (seriesMarker != null)
				{
					seriesMarker.GenerateDrawingObjects(startDataPoint, endDataPoint);
					visualGridObjList.Add(seriesMarker);
				}
			}//try
			catch (Exception) {}
		}

		protected SeriesMarkerBase CreateBarSeriesMarker(Grid grid, SeriesDrawing seriesDrawing,
			Hashtable axisMap, int nthSeries, int totalSeries)
		{
			SeriesMarkerBase seriesMarker = null;

			if (this.isHorizontalTypeChart)
			{
				seriesMarker = new SeriesMarker2DBarHorz(grid, seriesDrawing, axisMap, nthSeries, totalSeries);
			}
			else
			{
				seriesMarker = new SeriesMarker2DBar(grid, seriesDrawing, axisMap, nthSeries, totalSeries);
			}
			return seriesMarker;
		}

		public override bool ReconcileSeriesData(SeriesDrawing seriesDrawing, int index)
		{
			bool blnReturn = base.ReconcileSeriesData(seriesDrawing, index);

			return blnReturn;
		}

		public override void ReconcileSeriesDrawingProperties(SeriesDrawing seriesDrawing)
		{
			try
			{
				MarkerType markerType = seriesDrawing.MarkerType;
				// A marker this chart type cannot mix is reset to CurChartType on the series
				// itself, so later code sees the reset value; it is then resolved to the default
				// for the flag settings below.
				if (! this.CanMarkerCoexist(markerType))
				{
					seriesDrawing.MarkerType = MarkerType.CurChartType;
					markerType = MarkerType.CurChartType;
				}
				
				if (MarkerType.CurChartType == markerType)
				{
					markerType = GetDefaultMarkerType();
				}

				// Marker labels are turned off for every series; Area and Bar only clear symbols
				// and leave the line and stick flags as they were.
				seriesDrawing.MarkerLabelsOn = false;

				switch (markerType)
				{
					case MarkerType.Area:
					{
						seriesDrawing.SymbolsOn = false;
						
						break;
					}

					case MarkerType.Bar:
					{
						seriesDrawing.SymbolsOn = false;

						break;
					}

					case MarkerType.Line:
					{
						seriesDrawing.LinesOn	= true;
						seriesDrawing.SymbolsOn = false;
						seriesDrawing.SticksOn	= false;

						break;
					}

					case MarkerType.Scatter:
					{
						seriesDrawing.LinesOn	= false;
						seriesDrawing.SymbolsOn = true;
						seriesDrawing.SticksOn	= false;

						break;
					}

					case MarkerType.Stick:
					{
						seriesDrawing.LinesOn	= false;
						seriesDrawing.SymbolsOn = false;
						seriesDrawing.SticksOn	= true;
						
						break;
					}

					// Range, Bubble, CandleStick and HighLow get past the check above only when a
					// subclass overrides CanMarkerCoexist or GetDefaultMarkerType.
					case MarkerType.Range:
					{
						seriesDrawing.LinesOn	= true;
						seriesDrawing.SymbolsOn = false;
						seriesDrawing.SticksOn	= false;
						
						break;
					}
					
					case MarkerType.Bubble:
					case MarkerType.CandleStick:
					case MarkerType.HighLow:
					{
						seriesDrawing.SymbolsOn = false;

						break;
					}
				}//switch
			}//try
			catch (Exception) {}
		}
		
		/// <summary>
		/// These hooks return true when the subclass has generated the whole list itself; the
		/// defaults return false, so the per-series loops run.
		/// </summary>
		protected virtual bool HandleBarSeriesList (Grid grid, ArrayList barList, Hashtable axisMap, ArrayList visualGridObjList, int startDataPoint, int endDataPoint)
		{
			return false;
		}

		protected virtual bool HandleAreaSeriesList(Grid grid, ArrayList areaList, Hashtable axisMap, ArrayList visualGridObjList, int startDataPoint, int endDataPoint)
		{
			return false;
		}
		
		/// <summary>
		/// Returns true at the first reconciled series on this axis whose stored MarkerType is Bar;
		/// CurChartType is not resolved to the default here. Returns false when none match or an
		/// exception is raised.
		/// </summary>
		public override bool DoesContainSideBySideBars(AxisBase axis, SeriesDrawingCollection seriesDrawingList)
		{
			try
			{
				foreach (SeriesDrawing seriesDrawing in seriesDrawingList)
				{
					if (seriesDrawing.IsReconciled)
					{
						if (axis.DoesSeriesBelongToAxis(seriesDrawing))
						{
							if (MarkerType.Bar == seriesDrawing.MarkerType)
							{
								return true;
							}
						}
					}
				}
			}
			catch (Exception) {}

			return false;
		}

		/// <summary>
		/// Each prime axis is activated if any reconciled series maps to it and deactivated
		/// otherwise; if an exception is raised during the scan, neither axis is changed.
		/// </summary>
		public override void ActivateOptionalAxis(SeriesDrawingCollection seriesDrawingList, Grid grid)
		{
			try
			{
				bool bUsingXPrime = false;
				bool bUsingYPrime = false;

				foreach (SeriesDrawing seriesDrawing in seriesDrawingList)
				{
					if (seriesDrawing.IsReconciled)
					{
						if (seriesDrawing.MapToXPrime)
						{
							bUsingXPrime = true;
						}

						if (seriesDrawing.MapToYPrime)
						{
							bUsingYPrime = true;
						}
					}
				}

				if (bUsingXPrime)
				{
					grid.ActivateAxis(AxisTypes.XPrime);
				}
				else
				{
					grid.DectivateAxis(AxisTypes.XPrime);
				}

				if (bUsingYPrime)
				{
					grid.ActivateAxis(AxisTypes.YPrime);
				}
				else
				{
					grid.DectivateAxis(AxisTypes.YPrime);
				}

			}
			catch (Exception) {}
		}

		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			MarkerIconBase iconBase;

			// Stick and any unlisted type, including CurChartType, fall back to the plain base
			// icon.
			switch (seriesMarkerType)
			{
				case MarkerType.Area:
					iconBase = new MarkerIconArea (legendObjPtr);
					break;

				case MarkerType.Bar:
					iconBase = new MarkerIconBar (legendObjPtr);
					break;

				case MarkerType.Bubble:
					iconBase = new MarkerIconBubble (legendObjPtr);
					break;

				case MarkerType.CandleStick:
					iconBase = new MarkerIconCandleStick (legendObjPtr);
					break;

				case MarkerType.HighLow:
					iconBase = new MarkerIconHighLow (legendObjPtr);
					break;

				case MarkerType.Line:
					iconBase = new MarkerIconLine (legendObjPtr);
					break;

				case MarkerType.Pie:
					iconBase = new MarkerIconPie (legendObjPtr);
					break;

				case MarkerType.Range:
					iconBase = new MarkerIconRange (legendObjPtr);
					break;

				case MarkerType.Scatter:
					iconBase = new MarkerIconScatter (legendObjPtr);
					break;

				default:
					iconBase = new MarkerIconBase(legendObjPtr);
					break;
			}
			return iconBase;
		}

		/// <summary>
		/// Axes absent from the map are skipped; every present X axis is set horizontal and every
		/// present Y axis vertical, neither reversed.
		/// </summary>
		public override void ReconcileAxisProperties(Hashtable axisMap)
		{
			AxisX axisX = (AxisX)axisMap[AxisTypes.X];

			if (axisX != null)
			{
				axisX.SetAxisHorizontal(true);
				axisX.ReverseValueDirection = false;
			}

			axisX = (AxisX)axisMap[AxisTypes.XPrime];
				if (axisX != null)
			{
				axisX.SetAxisHorizontal(true);
				axisX.ReverseValueDirection = false;
			}

			AxisY axisY = (AxisY)axisMap[AxisTypes.Y];

			if (axisY != null)
			{
				axisY.SetAxisHorizontal(false);
				axisY.ReverseValueDirection = false;
			}

			axisY = (AxisY)axisMap[AxisTypes.YPrime];
			if (axisY != null)
			{
				axisY.SetAxisHorizontal(false);
				axisY.ReverseValueDirection = false;
			}
		}
	}
}
