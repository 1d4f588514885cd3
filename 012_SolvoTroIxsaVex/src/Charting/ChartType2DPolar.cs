using System;
using System.Collections;
using System.Diagnostics;

using SolvoTro.IxsaVex.SeriesData;
using SolvoTro.IxsaVex.Engine;
using SolvoTro.IxsaVex.Engine3D;

namespace SolvoTro.IxsaVex.Charting
{
	[System.CLSCompliant(true)]
	class ChartType2DPolar:ChartTypeBase
	{
		#region Methods
		public ChartType2DPolar():base()
		{
		}

		public override ChartType GetChartType()
		{
			return ChartType.Polar2D;
		}

		public override MarkerType GetDefaultMarkerType()
		{
			return MarkerType.Polar;
		}

		// virtual functions to help in Axes management
		public override ArrayList GetRequiredAxisTypes()
		{
			ArrayList requiredAxes = new ArrayList();
			requiredAxes.Add(AxisTypes.Radius);
			requiredAxes.Add(AxisTypes.Angle);
			return requiredAxes;
		}

		public override ArrayList GetOptionalAxisTypes()
		{
			ArrayList optionalAxes = new ArrayList();
			return optionalAxes;
		}

		// determine max data points for this series
		public override bool ReconcileSeriesData(SeriesDrawing seriesDrawing, int index)
		{
			Series series = seriesDrawing.GetSeries();
			int rCount = series.DataPointCount(SeriesComponent.Radius);
			int aCount = series.DataPointCount(SeriesComponent.Angle);
			// The longer of the two components sets the series length, so a series with 8 radii
			// and 5 angles reports 8 points; the shorter component is left for the marker to
			// handle.
			seriesDrawing.MaxDataPoints = Math.Max(rCount, aCount);
			return true;
		}

		/// <summary>
		/// Every out value starts at zero, so an axis with no matching reconciled series reports a
		/// range of 0..0 with 0 points.
		/// </summary>
		public override void GetAxisData(AxisBase axis, SeriesDrawingCollection seriesDrawingList, 
			int startDataPoint, int endDataPoint, 
			out double minValue, out double maxValue, 
			out int points)
		{
			minValue = 0; maxValue = 0; points = 0;


			try {
				bool haveSeriesBeenScanned = true;

				// loop thru each series to determine the following
				// a) max# of data points across all series
				// b) min & max values
				foreach (SeriesDrawing seriesDrawing in seriesDrawingList) {
					// Series that failed reconciliation or belong to another axis add nothing to
					// the point count or to the range.
					if (seriesDrawing.IsReconciled && axis.DoesSeriesBelongToAxis(seriesDrawing)) {
						// get max # of data points
						if (points < seriesDrawing.MaxDataPoints) 
							points = seriesDrawing.MaxDataPoints;

						Series series = seriesDrawing.GetSeries();
						if (series != null) {	
							// get min & max values
							double seriesMin = 0, seriesMax = 0;
							int realStartDataPoint = 0, realEndDataPoint = 0;
							int realPointsMax = 0;
							// The running maximum is passed in, so the clamped range for a later
							// series can be wider than for an earlier one.
							CalcDataPointRange(startDataPoint, endDataPoint, points,
								out realStartDataPoint, out realEndDataPoint, 
								out realPointsMax);
							series.FindMinMaxValues(axis.GetSeriesComponentType(),
								realStartDataPoint, realEndDataPoint,
								out seriesMin, out seriesMax);

							// The first scanned series seeds min and max directly; seeding from
							// the zero defaults would wrongly pull an all-positive range down to
							// include 0.
							if (haveSeriesBeenScanned) {
								minValue = seriesMin;
								maxValue = seriesMax;
								haveSeriesBeenScanned = false;
							} else {
								if (minValue > seriesMin)
									minValue = seriesMin;
								if (maxValue < seriesMax)
									maxValue = seriesMax;					
							}
						}						
					}					
				}
			} catch (Exception) {
				// Any failure is swallowed here, and whatever min, max and count had been gathered
				// so far is returned.
				Debug.Assert(false);
			}
		}
		
		// Below are functions used to manage Markers
		public override bool CanMarkerCoexist(MarkerType markerType)
		{
			bool gotMatch = false;

			// Only the chart's own default style and Polar are accepted; any other marker type is
			// reset by ReconcileSeriesDrawingProperties.
			switch (markerType) {
				case MarkerType.CurChartType:
				case MarkerType.Polar:
					gotMatch = true;
					break;
			};

			return gotMatch;
		}

		public override void GenerateGridDrawingObjects(Grid grid, 
			SeriesDrawingCollection seriesDrawingList, 
			Hashtable axisMap,
			ArrayList visualGridObjList,
			int startDataPoint, int endDataPoint)
		{
			// determine which series can be displayed in CHARTTYPE_2D_POLAR_CHART
			ArrayList acceptableSeriesDrawing = new ArrayList();
			try {
				foreach (SeriesDrawing seriesDrawing in seriesDrawingList) {
					if (seriesDrawing.IsReconciled) {
						MarkerType markerType = seriesDrawing.MarkerType;
						// CurChartType stands for this chart's default, so it has to be resolved
						// before the switch or those series would be dropped.
						if (markerType == MarkerType.CurChartType)
							markerType = GetDefaultMarkerType();

						switch (markerType) {
								// since we've activated the following markers, add the 
								// corresponding series to list
							case MarkerType.Polar:
								acceptableSeriesDrawing.Add(seriesDrawing);
								break;
						};
					}
				} // end of foreach
			} catch (Exception) {
				Debug.Assert(false);
			}
				
			// now that we've determined which series to display,
			// go throught this list and create drawing objects for each
			try {
				// The series ordinal is 1-based and counts only accepted series, so skipped series
				// leave no gaps.
				int nthSeries = 1;
				foreach (SeriesDrawing seriesDrawing in acceptableSeriesDrawing) {
					GenerateGridDrawingObjectForSeries(grid, axisMap, 
						visualGridObjList, seriesDrawing, 
						nthSeries, acceptableSeriesDrawing.Count,
						startDataPoint, endDataPoint);
					nthSeries++;
				}
			} catch (Exception) {
				Debug.Assert(false);
			}
		}
		
		virtual protected void GenerateGridDrawingObjectForSeries(Grid grid, 
			Hashtable axisMap,
			ArrayList visualGridObjList,
			SeriesDrawing seriesDrawing, int nthSeries, int totalSeries,
			int startDataPoint, int endDataPoint)
		{
			try {
				MarkerType markerType = seriesDrawing.MarkerType;
				if (markerType == MarkerType.CurChartType)
					markerType = GetDefaultMarkerType();

				// create the object
				SeriesMarkerBase seriesMarker = null;
				switch (markerType) {
					case MarkerType.Polar:
							seriesMarker = new SeriesMarker2DPolar(grid, seriesDrawing, axisMap);
						break;
				};

				// generate the GraphicObject required by this specific marker
				if (seriesMarker != null) {
					seriesMarker.GenerateDrawingObjects(startDataPoint, endDataPoint);

					// add the new marker obj to the list
					visualGridObjList.Add(seriesMarker);
				}
			} catch (Exception) {
				Debug.Assert(false);
			}
		}

		public override void ReconcileSeriesDrawingProperties(SeriesDrawing seriesDrawing)
		{
			try {
				MarkerType markerType = seriesDrawing.MarkerType;
				// An incompatible marker is stored back as CurChartType, so later passes resolve
				// it to Polar.
				if (!CanMarkerCoexist(markerType)) {
					seriesDrawing.MarkerType = MarkerType.CurChartType;
					markerType = MarkerType.CurChartType;
				}
				if (markerType == MarkerType.CurChartType)
					markerType = GetDefaultMarkerType();

				// setting of properties is based on the Marker
				switch (markerType) {
					case MarkerType.Polar:
						// these overrides can only be set for `automatic`
						seriesDrawing.MarkerLabelsOn = false;
						seriesDrawing.LinesOn = true;
						seriesDrawing.SymbolsOn = true;
						seriesDrawing.SticksOn = false;
						break;
				};
			} catch (Exception) {
			}
		}
		#endregion

		#region Marker Icon functions
		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			MarkerIconBase retVal = null;

			switch (seriesMarkerType) {
				case MarkerType.Polar:
					// Polar legend entries reuse the scatter icon; any other marker type gives a
					// null icon.
					retVal = new MarkerIconScatter(legendObjPtr);
					break;
			};

			return retVal;
		}
		#endregion
	}
}
