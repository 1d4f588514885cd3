/*
 * Configures a two-dimensional range chart over the inherited category behaviour. A series
 * qualifies when its marker is Range or Automatic and it has both High and Low.
 * ReconcileSeriesData sizes each qualifying series, GetAxisData spans its Low and High values on
 * the Y axis, and GenerateGridDrawingObjects adds a range marker per qualifying series after the
 * base output. Other marker types are left to the inherited logic, and the X axes lose gap
 * alignment.
 */
using System;
using System.Collections;

using GsData = SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
    [CLSCompliant(true)]
    internal class ChartTypeCommon2DRange : ChartTypeCommon2DCategory
    {
        public ChartTypeCommon2DRange()
        {
        }

        public override ChartType GetChartType()
        {
            return ChartType.Range2D;
        }

        /// <summary>
        /// Range is always allowed to coexist; every other marker type keeps the base answer.
        /// </summary>
        public override bool CanMarkerCoexist(MarkerType markerType)
        {
            bool retVal = base.CanMarkerCoexist(markerType);
            switch(markerType)
            {
                case MarkerType.Range:
                    {
                        retVal = true;
                        break;
                    }
            }

            return retVal;
        }

        public override MarkerType GetDefaultMarkerType()
        {
            return MarkerType.Range;
        }

        /// <summary>
        /// The base runs first, then gap alignment is cleared on X and XPrime when present. A
        /// non-AxisX entry makes the cast throw.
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
        /// Automatic is handled like Range. Without both High and Low the method returns false, and
        /// the base is not asked.
        /// </summary>
        public override bool ReconcileSeriesData(SeriesDrawing seriesDrawing, int index)
        {
            bool bReconciled = false;

            if ((MarkerType.Range == seriesDrawing.MarkerType) || (MarkerType.Automatic == seriesDrawing.MarkerType))
            {
                SolvoTro.IxsaVex.SeriesData.Series series = seriesDrawing.GetSeries();
                if (series.HasComponent(GsData.SeriesComponent.High) &&
                    series.HasComponent(GsData.SeriesComponent.Low))
                {
                    int countX = series.DataPointCount(GsData.SeriesComponent.X);
                    int countHigh = series.DataPointCount(GsData.SeriesComponent.High);
                    int countLow = series.DataPointCount(GsData.SeriesComponent.Low);
                    // The longest of X, High and Low sets MaxDataPoints: 15, 16 and 14 give 16.
                    int maxDataPoints = Math.Max(countX, countHigh);
                    seriesDrawing.MaxDataPoints = Math.Max(maxDataPoints, countLow);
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
        /// Merges every reconciled series on this axis into one extent and point count. When
        /// nothing qualifies, the zero initial values are returned.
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
                        // points tracks the largest MaxDataPoints seen so far, including this
                        // series, and that running value drives the index range below.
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
                            // Converts the requested start and end into series indexes for this
                            // series.
                            CalcDataPointRange(startDataPoint, endDataPoint, points, out startSeriesPoint, out endSeriesPoint, out numDataPointsToDraw);
                            if ((MarkerType.Range == seriesDrawing.MarkerType) || (MarkerType.Automatic == seriesDrawing.MarkerType))
                            {
                                if (AxisTypes.Y == axis.GetAxisType())
                                {
                                    //For Range, need to include low & high values too
                                    double lowMinValue = 0.0;
                                    double lowMaxValue = 0.0;
                                    double highMinValue = 0.0;
                                    double highMaxValue = 0.0;
                                    series.FindMinMaxValues(GsData.SeriesComponent.Low, startSeriesPoint, endSeriesPoint, out lowMinValue, out lowMaxValue);
                                    series.FindMinMaxValues(GsData.SeriesComponent.High, startSeriesPoint, endSeriesPoint, out highMinValue, out highMaxValue);

                                    // The extremes of both bounds are combined, so the Y range
                                    // covers every band: Low 3..7 and High 6..11 give 3..11.
                                    seriesMinValue = Math.Min(lowMinValue, highMinValue);
                                    seriesMaxValue = Math.Max(lowMaxValue, highMaxValue);
                                }
                                else
                                {
                                    // Outside the Y axis, the axis names the single component to
                                    // scan.
                                    series.FindMinMaxValues(axis.GetSeriesComponentType(), startSeriesPoint, endSeriesPoint, out seriesMinValue, out seriesMaxValue);
                                }
                            }
                            else
                            {
                                series.FindMinMaxValues(axis.GetSeriesComponentType(), startSeriesPoint, endSeriesPoint, out seriesMinValue, out seriesMaxValue);
                            }

                            // The first series with values seeds the range; later ones only widen
                            // it. A series with a null GetSeries adds to points but not to the
                            // range.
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
                // An exception ends the scan and is dropped; the outputs keep the values merged
                // before it.
                ex.ToString();
            }
        }

        /// <summary>
        /// Base objects are added first, then one range marker for each reconciled series whose
        /// marker is Automatic or Range; other types are left to the base.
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
                            case MarkerType.Range:
                                {
                                    // The marker is built, filled for the requested points and
                                    // only then added, so a throw during generation keeps it out
                                    // of the list.
                                    SeriesMarker2DRange markerRange = new SeriesMarker2DRange(grid, seriesDrawing, axisMap);
                                    markerRange.GenerateDrawingObjects(startDataPoint, endDataPoint);

                                    //add markers to visual object list
                                    visualGridObjList.Add(markerRange);
                                    break;
                                }
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                // A failure stops the loop; markers already added remain.
                ex.ToString();
            }
        }
    }
}
