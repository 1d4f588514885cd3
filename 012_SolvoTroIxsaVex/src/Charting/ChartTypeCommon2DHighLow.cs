/*
 * Configures a two-dimensional high-low chart over the inherited category behaviour. A series
 * qualifies when its marker is HighLow or Automatic and it has High and Low; Open and Close are
 * optional extras. ReconcileSeriesData sizes each qualifying series, GetAxisData merges Low, High
 * and any Open or Close values into the Y range, and GenerateGridDrawingObjects adds a high-low
 * marker per qualifying series after the base output. Other marker types are left to the inherited
 * logic, and the X axes lose gap alignment.
 */
using System;
using System.Collections;

using GsData = SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
    [CLSCompliant(true)]
    internal class ChartTypeCommon2DHighLow : ChartTypeCommon2DCategory
    {
        public ChartTypeCommon2DHighLow()
        {

        }

        public override ChartType GetChartType()
        {
            return ChartType.HighLow2D;
        }

        /// <summary>
        /// HighLow is always allowed to coexist; every other marker type keeps the base answer.
        /// </summary>
        public override bool CanMarkerCoexist(MarkerType markerType)
        {
            bool retVal = base.CanMarkerCoexist(markerType);
            switch(markerType)
            {
                case MarkerType.HighLow:
                    {
                        retVal = true;
                        break;
                    }
            }

            return retVal;
        }

        public override MarkerType GetDefaultMarkerType()
        {
            return MarkerType.HighLow;
        }

        /// <summary>
        /// The base runs first, then gap alignment is cleared on whichever of X and XPrime exist. A
        /// non-AxisX entry under either key makes the cast throw.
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
        /// Automatic is treated as HighLow. Missing High or Low returns false without falling back
        /// to the base.
        /// </summary>
        public override bool ReconcileSeriesData(SeriesDrawing seriesDrawing, int index)
        {
            bool bReconciled = false;

            if ((MarkerType.HighLow == seriesDrawing.MarkerType) || (MarkerType.Automatic == seriesDrawing.MarkerType))
            {
                SolvoTro.IxsaVex.SeriesData.Series series = seriesDrawing.GetSeries();
                if (series.HasComponent(GsData.SeriesComponent.High) &&
                    series.HasComponent(GsData.SeriesComponent.Low))
                {
                    int countX = series.DataPointCount(GsData.SeriesComponent.X);
                    int countHigh = series.DataPointCount(GsData.SeriesComponent.High);
                    int countLow = series.DataPointCount(GsData.SeriesComponent.Low);

                    // Open and Close are optional. Their counts stay 0 when the component is
                    // absent, so they cannot raise the maximum.
                    int countOpen = 0;
                    int countClose = 0;
                    if (series.HasComponent(GsData.SeriesComponent.Close))
                    {
                        countClose = series.DataPointCount(GsData.SeriesComponent.Close);
                    }

                    if(series.HasComponent(GsData.SeriesComponent.Open))
                    {
                        countOpen = series.DataPointCount(GsData.SeriesComponent.Open);
                    }

                    // The result is the longest component: X 20, High 20, Low 19, no Open and
                    // Close 21 give 21.
                    int maxDataPoints = Math.Max(countX, countHigh);
                    maxDataPoints = Math.Max(maxDataPoints, countLow);
                    maxDataPoints = Math.Max(maxDataPoints, countOpen);
                    maxDataPoints = Math.Max(maxDataPoints, countClose);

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
        /// Combines every reconciled series on this axis into one extent and point count. The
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
                        // The running maximum of MaxDataPoints is passed on to CalcDataPointRange,
                        // so the order of the series list affects the range each series is scanned
                        // over.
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
                            // Turns the requested start and end into series indexes for this scan.
                            CalcDataPointRange(startDataPoint, endDataPoint, points, out startSeriesPoint, out endSeriesPoint, out numDataPointsToDraw);
                            if ((MarkerType.HighLow == seriesDrawing.MarkerType) || (MarkerType.Automatic == seriesDrawing.MarkerType))
                            {
                                if (AxisTypes.Y == axis.GetAxisType())
                                {
                                    //For highlow, need to include low & high & close & open values too
                                    double lowMinValue = 0.0;
                                    double lowMaxValue = 0.0;
                                    double highMinValue = 0.0;
                                    double highMaxValue = 0.0;
                                    series.FindMinMaxValues(GsData.SeriesComponent.Low, startSeriesPoint, endSeriesPoint, out lowMinValue, out lowMaxValue);
                                    series.FindMinMaxValues(GsData.SeriesComponent.High, startSeriesPoint, endSeriesPoint, out highMinValue, out highMaxValue);

                                    // Low and High are always scanned for a high-low series on the
                                    // Y axis and combined into the first extent.
                                    seriesMinValue = Math.Min(lowMinValue, highMinValue);
                                    seriesMaxValue = Math.Max(lowMaxValue, highMaxValue);

                                    // Close and Open are scanned only when present, so a series
                                    // without them is ranged by Low and High alone. Low 5..9, High
                                    // 8..12 and Close 6..13 give 5..13.
                                    if (series.HasComponent(GsData.SeriesComponent.Close))
                                    {
                                        double closeMinValue = 0.0;
                                        double closeMaxValue = 0.0;
                                        series.FindMinMaxValues(GsData.SeriesComponent.Close, startSeriesPoint, endSeriesPoint, out closeMinValue, out closeMaxValue);
                                        seriesMinValue = Math.Min(seriesMinValue, closeMinValue);
                                        seriesMaxValue = Math.Max(seriesMaxValue, closeMaxValue);
                                    }

                                    if (series.HasComponent(GsData.SeriesComponent.Open))
                                    {
                                        double openMinValue = 0.0;
                                        double openMaxValue = 0.0;
                                        series.FindMinMaxValues(GsData.SeriesComponent.Open, startSeriesPoint, endSeriesPoint, out openMinValue, out openMaxValue);
                                        seriesMinValue = Math.Min(seriesMinValue, openMinValue);
                                        seriesMaxValue = Math.Max(seriesMaxValue, openMaxValue);
                                    }
                                }
                                else
                                {
                                    // On other axes the axis supplies the component to scan.
                                    series.FindMinMaxValues(axis.GetSeriesComponentType(), startSeriesPoint, endSeriesPoint, out seriesMinValue, out seriesMaxValue);
                                }
                            }
                            else
                            {
                                series.FindMinMaxValues(axis.GetSeriesComponentType(), startSeriesPoint, endSeriesPoint, out seriesMinValue, out seriesMaxValue);
                            }

                            // The first series with values seeds the range and later ones only
                            // widen it. A series with a null GetSeries counts toward points but
                            // adds no values.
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
                // An exception ends the scan and is discarded; the outputs keep the values merged
                // so far.
                ex.ToString();
            }
        }

        /// <summary>
        /// The base objects go into visualGridObjList first, then one high-low marker for each
        /// reconciled series whose marker is Automatic or HighLow.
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
                            case MarkerType.HighLow:
                                {
                                    // The marker is added only after GenerateDrawingObjects
                                    // returns, so a throw during generation keeps it out of the
                                    // list.
                                    SeriesMarker2DHighLow markerHighLow = new SeriesMarker2DHighLow(grid, seriesDrawing, axisMap);
                                    markerHighLow.GenerateDrawingObjects(startDataPoint, endDataPoint);

                                    //add markers to visual object list
                                    visualGridObjList.Add(markerHighLow);
                                    break;
                                }
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                // A failure stops the loop; markers added earlier stay in the list.
                ex.ToString();
            }
        }
    }
}
