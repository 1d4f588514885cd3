/*
 * Configures a two-dimensional candlestick chart over the inherited category behaviour. A series
 * qualifies when its marker is CandleStick or Automatic and it holds High, Low, Open and Close.
 * ReconcileSeriesData sizes such a series from the longest of those components and X. GetAxisData
 * merges the extremes of all four prices into the Y range, and GenerateGridDrawingObjects adds a
 * candlestick marker per qualifying series after the base output. Other marker types fall through
 * to the base at every step, and the X axes have gap alignment turned off.
 */
using System;
using System.Collections;

using GsData = SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
    [CLSCompliant(true)]
    internal class ChartTypeCommon2DCandleStick : ChartTypeCommon2DCategory
    {
        public ChartTypeCommon2DCandleStick()
        {
        }

        public override ChartType GetChartType()
        {
            return ChartType.CandleStick2D;
        }

        /// <summary>
        /// Keeps the base answer for every marker type except CandleStick, which is always allowed
        /// alongside this chart type.
        /// </summary>
        public override bool CanMarkerCoexist(MarkerType markerType)
        {
            bool retVal = base.CanMarkerCoexist(markerType);
            switch(markerType)
            {
                case MarkerType.CandleStick:
                    {
                        retVal = true;
                        break;
                    }
            }

            return retVal;
        }

        public override MarkerType GetDefaultMarkerType()
        {
            return MarkerType.CandleStick;
        }

        /// <summary>
        /// Base reconciliation comes first, then gap alignment is cleared on X and XPrime. Absent
        /// entries come back null and are skipped; a non-AxisX entry makes the cast throw.
        /// </summary>
        public override void ReconcileAxisProperties(Hashtable axisMap)
        {
            base.ReconcileAxisProperties(axisMap);

            AxisX axisX = (AxisX)axisMap[(object)AxisTypes.X];
            if (null != axisX)
            {
                axisX.IsGapAligned = false;
            }

            axisX = (AxisX)axisMap[(object)AxisTypes.XPrime];
            if (null != axisX)
            {
                axisX.IsGapAligned = false;
            }
        }

        /// <summary>
        /// Automatic counts as CandleStick. All four price components are required; lacking any of
        /// them returns false, and the base is not asked.
        /// </summary>
        public override bool ReconcileSeriesData(SeriesDrawing seriesDrawing, int index)
        {
            bool bReconciled = false;

            if ((MarkerType.CandleStick == seriesDrawing.MarkerType) || (MarkerType.Automatic == seriesDrawing.MarkerType))
            {
                SolvoTro.IxsaVex.SeriesData.Series series = seriesDrawing.GetSeries();
                if (series.HasComponent(GsData.SeriesComponent.High) &&
                    series.HasComponent(GsData.SeriesComponent.Low) &&
                    series.HasComponent(GsData.SeriesComponent.Open) &&
                    series.HasComponent(GsData.SeriesComponent.Close))
                {
                    int countX = series.DataPointCount(GsData.SeriesComponent.X);
                    int countHigh = series.DataPointCount(GsData.SeriesComponent.High);
                    int countLow = series.DataPointCount(GsData.SeriesComponent.Low);
                    int countClose = series.DataPointCount(GsData.SeriesComponent.Close);
                    int countOpen = series.DataPointCount(GsData.SeriesComponent.Open);

                    // The chained maxima pick the longest of five counts: X 30, High 30, Low 30,
                    // Close 29 and Open 28 give 30.
                    int maxDataPoints = Math.Max(countX, countHigh);
                    maxDataPoints = Math.Max(maxDataPoints, countLow);
                    maxDataPoints = Math.Max(maxDataPoints, countClose);
                    maxDataPoints = Math.Max(maxDataPoints, countOpen);

                    seriesDrawing.MaxDataPoints = maxDataPoints;
                    bReconciled = true;
                }
            }
            else
            {
                bReconciled = base.ReconcileSeriesData(seriesDrawing, index);
            }

            return bReconciled;
        }

        /// <summary>
        /// Builds one axis extent and point count from every reconciled series on this axis. The
        /// outputs start at zero, so an axis with no qualifying series gets 0, 0 and 0.
        /// </summary>
        public override void GetAxisData(AxisBase axis, SeriesDrawingCollection seriesDrawingList, int startDataPoint, int endDataPoint,
                                        out double minValue, out double maxValue, out int points)
        {
            minValue = 0.0;
            maxValue = 0.0;
            points = 0;

            try
            {
                bool isFirstSeries = true;
                foreach (SeriesDrawing seriesDrawing in seriesDrawingList)
                {
                    if (seriesDrawing.IsReconciled && axis.DoesSeriesBelongToAxis(seriesDrawing))
                    {
                        // points keeps the largest MaxDataPoints seen so far. The range computed
                        // below for a series depends on the series before it as well as on its own
                        // count.
                        if (points < seriesDrawing.MaxDataPoints)
                        {
                            points = seriesDrawing.MaxDataPoints;
                        }

                        SolvoTro.IxsaVex.SeriesData.Series series = seriesDrawing.GetSeries();
                        if (null != series)
                        {
                            double seriesMinValue = 0.0;
                            double seriesMaxValue = 0.0;

                            int startSeriesPoint = 0;
                            int endSeriesPoint = 0;

                            int numDataPointsToDraw = 0;
                            // Converts the requested start and end into series indexes based on
                            // that running count.
                            CalcDataPointRange(startDataPoint, endDataPoint, points, out startSeriesPoint, out endSeriesPoint, out numDataPointsToDraw);
                            if ((MarkerType.CandleStick == seriesDrawing.MarkerType) || (MarkerType.Automatic == seriesDrawing.MarkerType))
                            {
                                if (AxisTypes.Y == axis.GetAxisType())
                                {
                                    //For candlestick, need to include low & high & open & close values too
                                    double lowMinValue = 0.0;
                                    double lowMaxValue = 0.0;
                                    double highMinValue = 0.0;
                                    double highMaxValue = 0.0;
                                    double closeMinValue = 0.0;
                                    double closeMaxValue = 0.0;
                                    double openMinValue = 0.0;
                                    double openMaxValue = 0.0;
                                    series.FindMinMaxValues(GsData.SeriesComponent.Low, startSeriesPoint, endSeriesPoint, out lowMinValue, out lowMaxValue);
                                    series.FindMinMaxValues(GsData.SeriesComponent.High, startSeriesPoint, endSeriesPoint, out highMinValue, out highMaxValue);

                                    // The Low and High extremes are combined first, then Close and
                                    // Open widen the result in turn, so the Y range covers every
                                    // price. Low 9..14, High 12..18, Close 10..16 and Open 10..15
                                    // give 9..18.
                                    seriesMinValue = Math.Min(lowMinValue, highMinValue);
                                    seriesMaxValue = Math.Max(lowMaxValue, highMaxValue);

                                    series.FindMinMaxValues(GsData.SeriesComponent.Close, startSeriesPoint, endSeriesPoint, out closeMinValue, out closeMaxValue);
                                    seriesMinValue = Math.Min(seriesMinValue, closeMinValue);
                                    seriesMaxValue = Math.Max(seriesMaxValue, closeMaxValue);

                                    series.FindMinMaxValues(GsData.SeriesComponent.Open, startSeriesPoint, endSeriesPoint, out openMinValue, out openMaxValue);
                                    seriesMinValue = Math.Min(seriesMinValue, openMinValue);
                                    seriesMaxValue = Math.Max(seriesMaxValue, openMaxValue);}
                                else
                                {
                                    // On an axis other than Y, the axis names the single component
                                    // to scan.
                                    series.FindMinMaxValues(axis.GetSeriesComponentType(), startSeriesPoint, endSeriesPoint, out seriesMinValue, out seriesMaxValue);
                                }
                            }
                            else
                            {
                                series.FindMinMaxValues(axis.GetSeriesComponentType(), startSeriesPoint, endSeriesPoint, out seriesMinValue, out seriesMaxValue);
                            }

                            // The first series with data sets the range; later series only lower
                            // the minimum or raise the maximum. A series with a null GetSeries is
                            // counted in points but adds no values.
                            if (isFirstSeries)
                            {
                                minValue = seriesMinValue;
                                maxValue = seriesMaxValue;
                                isFirstSeries = false;
                            }
                            else
                            {
                                if (minValue > seriesMinValue)
                                {
                                    minValue = seriesMinValue;
                                }

                                if (maxValue < seriesMaxValue)
                                {
                                    maxValue = seriesMaxValue;
                                }
                            }
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                // An exception stops the scan and is discarded; the outputs hold whatever had been
                // merged before it.
                ex.ToString();
            }
        }

        /// <summary>
        /// Base objects are added first, then one candlestick marker for each reconciled series
        /// whose marker is Automatic or CandleStick; other marker types get nothing here.
        /// </summary>
        public override void GenerateGridDrawingObjects(Grid grid, SeriesDrawingCollection seriesDrawingList, Hashtable axisMap, ArrayList visualGridObjList, int startDataPoint, int endDataPoint)
        {
            base.GenerateGridDrawingObjects(grid, seriesDrawingList, axisMap, visualGridObjList, startDataPoint, endDataPoint);

            try
            {
                foreach (SeriesDrawing seriesDrawing in seriesDrawingList)
                {
                    if (seriesDrawing.IsReconciled)
                    {
                        MarkerType markerType = seriesDrawing.MarkerType;
                        switch (markerType)
                        {
                            case MarkerType.Automatic:
                            case MarkerType.CandleStick:
                                {
                                    // Add follows GenerateDrawingObjects, so a throw during
                                    // generation leaves this marker out of the list.
                                    SeriesMarker2DCandleStick markerCandleStick = new SeriesMarker2DCandleStick(grid, seriesDrawing, axisMap);
                                    markerCandleStick.GenerateDrawingObjects(startDataPoint, endDataPoint);

                                    //add markers to visual object list
                                    visualGridObjList.Add(markerCandleStick);
                                    break;
                                }
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                // A failure ends the loop; markers already in visualGridObjList remain.
                ex.ToString();
            }
        }
    }
}
