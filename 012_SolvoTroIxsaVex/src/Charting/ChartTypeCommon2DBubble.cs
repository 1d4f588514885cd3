/*
 * Configures a two-dimensional bubble chart on top of the category chart behaviour it inherits. A
 * series counts as bubble data when its marker is Bubble or Automatic and it carries Y and Radius
 * components. ReconcileSeriesData records the point count of each such series. GetAxisData folds
 * the reconciled series into one axis extent, and GenerateGridDrawingObjects adds one bubble
 * marker per qualifying series after the base output. Series with other marker types go back to
 * the inherited logic at each step, and the X axes have gap alignment switched off.
 */
using System;
using System.Collections;

using GsData = SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
    [CLSCompliant(true)]
    internal class ChartTypeCommon2DBubble : ChartTypeCommon2DCategory
    {
        public ChartTypeCommon2DBubble()
        {

        }

        public override ChartType GetChartType()
        {
            return ChartType.Bubble2D;
        }

        /// <summary>
        /// Starts from the inherited answer and forces true only for Bubble, so every other marker
        /// type keeps whatever the base decided.
        /// </summary>
        public override bool CanMarkerCoexist(MarkerType markerType)
        {
            bool retVal = base.CanMarkerCoexist(markerType);
            switch(markerType)
            {
                case MarkerType.Bubble:
                    {
                        retVal = true;
                        break;
                    }
            }

            return retVal;
        }

        public override MarkerType GetDefaultMarkerType()
        {
            return MarkerType.Bubble;
        }

        /// <summary>
        /// The inherited reconciliation runs first, then gap alignment is turned off on the primary
        /// and secondary X axes. A missing key gives null from the Hashtable and is skipped; an
        /// entry that is not an AxisX makes the cast throw.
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
        /// Automatic is handled the same as Bubble here. When Y or Radius is missing, the method
        /// returns false without consulting the base, so that series stays unreconciled.
        /// </summary>
        public override bool ReconcileSeriesData(SeriesDrawing seriesDrawing, int index)
        {
            bool bReconciled = false;

            if ((MarkerType.Bubble == seriesDrawing.MarkerType) || (MarkerType.Automatic == seriesDrawing.MarkerType))
            {
                SolvoTro.IxsaVex.SeriesData.Series series = seriesDrawing.GetSeries();
                if (series.HasComponent(GsData.SeriesComponent.Y) &&
                    series.HasComponent(GsData.SeriesComponent.Radius))
                {
                    int countX = series.DataPointCount(GsData.SeriesComponent.X);
                    int countY = series.DataPointCount(GsData.SeriesComponent.Y);
                    int countRadius = series.DataPointCount(GsData.SeriesComponent.Radius);
                    // MaxDataPoints is the longest of the three component counts, so ragged data
                    // is sized by its largest component: X 10, Y 12 and Radius 8 give 12.
                    int maxDataPoints = Math.Max(countX, countY);
                    seriesDrawing.MaxDataPoints = Math.Max(maxDataPoints, countRadius);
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
        /// Produces the value extent and point count an axis needs from every reconciled series
        /// that belongs to it. The outputs start at zero, so when no series qualifies the caller
        /// gets 0, 0 and 0.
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
                        // points is a running maximum. The range computed below for a series
                        // therefore uses the largest MaxDataPoints seen so far, including this
                        // series, and not only its own count.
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
                            // Maps the requested start and end onto series indexes, using that
                            // running count.
                            CalcDataPointRange(startDataPoint, endDataPoint, points, out startSeriesPoint, out endSeriesPoint, out numDataPointsToDraw);
                            if ((MarkerType.Bubble == seriesDrawing.MarkerType) || (MarkerType.Automatic == seriesDrawing.MarkerType))
                            {
                                // For a bubble series on the Y axis, only the Y component is
                                // scanned, so radius values do not enter the extent. Any other
                                // axis names the component to scan through GetSeriesComponentType.
                                if (AxisTypes.Y == axis.GetAxisType())
                                {
                                    double yMinValue = 0.0;
                                    double yMaxValue = 0.0;
                                    series.FindMinMaxValues(GsData.SeriesComponent.Y, startSeriesPoint, endSeriesPoint, out yMinValue, out yMaxValue);

                                    seriesMinValue = yMinValue;
                                    seriesMaxValue = yMaxValue;
                                }
                                else
                                {
                                    series.FindMinMaxValues(axis.GetSeriesComponentType(), startSeriesPoint, endSeriesPoint, out seriesMinValue, out seriesMaxValue);
                                }
                            }
                            else
                            {
                                series.FindMinMaxValues(axis.GetSeriesComponentType(), startSeriesPoint, endSeriesPoint, out seriesMinValue, out seriesMaxValue);
                            }

                            // The first series with data seeds the range and later ones only widen
                            // it: Y ranges 2..8 and then -1..5 give -1..8. A series whose
                            // GetSeries returns null neither seeds nor widens the range.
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
                // Any exception ends the loop and is dropped; the outputs keep the values reached
                // up to that point.
                ex.ToString();
            }
        }

        /// <summary>
        /// The base runs first, so its objects come before the bubble markers in visualGridObjList.
        /// Only reconciled series with an Automatic or Bubble marker get a marker here.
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
                            case MarkerType.Bubble:
                                {
                                    SeriesMarker2DBubble markerBubble = new SeriesMarker2DBubble(grid, seriesDrawing, axisMap);

                                    //Calculate Radius values
                                    double minValue = 0;
                                    double maxValue = 0;
                                    // The radius extent is taken over startDataPoint..endDataPoint
                                    // exactly as passed in, not over the range from
                                    // CalcDataPointRange. It is set on the marker before
                                    // GenerateDrawingObjects runs.
                                    seriesDrawing.GetSeries().FindMinMaxValues(GsData.SeriesComponent.Radius, startDataPoint, endDataPoint, out minValue, out maxValue);
                                    markerBubble.SetRadiusRange(minValue, maxValue);

                                    markerBubble.GenerateDrawingObjects(startDataPoint, endDataPoint);

                                    //add markers to visual object list
                                    visualGridObjList.Add(markerBubble);
                                    break;
                                }
                        }
                    }
                }
            }
            catch (System.Exception ex)
            {
                // A failure on one series stops the loop; markers already added stay in the list.
                ex.ToString();
            }
        }
    }
}
