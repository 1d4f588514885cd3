/*
 * Provides two chart types built on ChartTypeBase: ChartType2DLinear for charts on X and Y axes,
 * and ChartType2DPie for pie charts. The base class drives them through its hooks:
 * ReconcileSeriesData marks which series can be drawn, GetRequiredAxisTypes feeds ActivateAxis,
 * and GetAxisData and GenerateGridDrawingObjects read only series already marked IsReconciled. For
 * linear charts, GetAxisData merges the min and max of every matching series over the requested
 * data-point range. For pie charts, the series whose marker resolves to Pie each become a
 * SeriesMarker2DPie added to the visual list, and the legend gets one entry per Y data point of
 * the first reconciled series.
 */
namespace SolvoTro.IxsaVex.Charting
{
    #region using directives

    using System;
    using System.Collections;
    using System.Xml.Schema;

    using SolvoTro.IxsaVex;
    using SolvoTro.IxsaVex.Charting;
    using SolvoTro.IxsaVex.Engine3D;
    using SolvoTro.IxsaVex.SeriesData;

    using SolvoTro;
    using System.Windows.Forms.Design;

    #endregion using directives

    #region Class ChartType2DLinear
    /// <summary>
    /// ChartType2DLinear
    /// </summary>
    [CLSCompliant(true)]
    internal class ChartType2DLinear : ChartTypeBase
    {
        #region Constructor
        /// <summary>
        /// ctor
        /// </summary>
        public ChartType2DLinear()
        {
        }
        #endregion

        #region Overrides
        /// <summary>
        /// subclass must add comment
        /// </summary>
        public override ArrayList GetRequiredAxisTypes()
        {
            // ActivateAxis in the base class turns every axis off and then passes this list to
            // grid.ActivateRequiredAxis, so only X and Y stay on for a linear chart.
            ArrayList al = new ArrayList();
            al.Add(AxisTypes.X);
            al.Add(AxisTypes.Y);

            return al;
        }

        /// <summary>
        /// subclass must add comment
        /// </summary>
        /// <returns></returns>
        public override ArrayList GetOptionalAxisTypes()
        {
            // These prime axes are only reported here; the base ActivateOptionalAxis does nothing,
            // so turning them on is left to an override.
            ArrayList al = new ArrayList();
            al.Add(AxisTypes.XPrime);
            al.Add(AxisTypes.YPrime);

            return al;
        }

        /// <summary>
        /// subclass must add comment
        /// </summary>
        /// <param name="axis"></param>
        /// <param name="seriesDrawingList"></param>
        /// <param name="minValue"></param>
        /// <param name="maxValue"></param>
        /// <param name="points"></param>
        public override void GetAxisData(AxisBase axis, SeriesDrawingCollection seriesDrawingList,
            int startDataPoint, int endDataPoint,
            out double minValue, out double maxValue, out int points)
        {
            // The outs are set before the try so that, if an exception is swallowed below, the
            // caller still gets zeros or whatever values were reached by then.
            minValue = 0d;
            maxValue = 0d;
            points = 0;

            try
            {
                // firstGo lets the first series that contributes seed min and max; comparing
                // against the initial zeros instead would report a min of 0 for data that runs,
                // say, from 5 to 20.
                bool firstGo = true;
                foreach (SeriesDrawing sd in seriesDrawingList)
                {
                    // Only series that reconciled and belong to this axis count; all others leave
                    // the results untouched.
                    if (sd.IsReconciled && axis.DoesSeriesBelongToAxis(sd))
                    {
                        // points will be the highest of it or the other axis
                        if (points < sd.MaxDataPoints)
                        {
                            // points is a running maximum, so it can only grow as later series are
                            // seen, and the range for each series is clamped against this running
                            // value.
                            points = sd.MaxDataPoints;
                        }

                        Series series = sd.GetSeries();
                        if (series != null)
                        {
                            double tempMinValue = 0;
                            double tempMaxValue = 0;

                            int fromDataPoint = 0;
                            int toDataPoint = 0;
                            int totalDataPoints = 0;
                            // Example: startDataPoint 2, endDataPoint 10 and points 6 give from 2
                            // and to min(10, 5) = 5, which is 4 points. A negative bound, or an
                            // end below the start, widens the range to 0 through points - 1.
                            CalcDataPointRange(startDataPoint, endDataPoint, points,
                                out fromDataPoint, out toDataPoint, out totalDataPoints);

                            // The axis decides which series component (for example X or Y) is
                            // scanned for its extremes within the range.
                            series.FindMinMaxValues(axis.GetSeriesComponentType(),
                                fromDataPoint, toDataPoint, out tempMinValue, out tempMaxValue);

                            if (firstGo)
                            {
                                minValue = tempMinValue;
                                maxValue = tempMaxValue;
                                firstGo = false;
                            }
                            else
                            {
                                // Later series only widen the range, so the result spans every
                                // contributing series.
                                if (minValue > tempMinValue)
                                {
                                    minValue = tempMinValue;
                                }
                                if (maxValue < tempMaxValue)
                                {
                                    maxValue = tempMaxValue;
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception e)
            {
            }
        }

        /// <summary>
        /// subclass must add comment
        /// </summary>
        /// <param name="seriesDrawing"></param>
        /// <param name="index"></param>
        /// <returns></returns>
        public override bool ReconcileSeriesData(SeriesDrawing seriesDrawing, int index)
        {
            Series series = seriesDrawing.GetSeries();
            // MaxDataPoints is the larger of the X and Y counts, so 3 X values and 5 Y values give
            // 5. A series is reconciled only when this is above zero, so an empty series is
            // skipped by GetAxisData and by the legend.
            int x = series.DataPointCount(SeriesComponent.X);
            int y = series.DataPointCount(SeriesComponent.Y);
            seriesDrawing.MaxDataPoints = Math.Max(x, y);

            return (seriesDrawing.MaxDataPoints > 0);
        }
        #endregion Overrides
    }
    #endregion

    #region Class ChartType2DPie
    /// <summary>
    /// ChartType2DPie
    /// </summary>
    [CLSCompliant(true)]
    internal class ChartType2DPie : ChartTypeBase
    {
        #region Constructor
        /// <summary>
        /// ctor
        /// </summary>
        public ChartType2DPie()
        {
        }
        #endregion

        #region Overrides
        /// <summary>
        /// subclass must add comment
        /// </summary>
        public override ChartType GetChartType()
        {
            return ChartType.Pie2D;
        }

        /// <summary>
        /// subclass must add comment
        /// </summary>
        public override MarkerType GetDefaultMarkerType()
        {
            return MarkerType.Pie;
        }

        /// <summary>
        /// subclass must add comment
        /// </summary>
        /// <returns></returns>
        public override ArrayList GetRequiredAxisTypes()
        {
            // A pie chart needs only the Pie axis and activates no X or Y axis.
            ArrayList al = new ArrayList();
            al.Add(AxisTypes.Pie);

            return al;
        }

        /// <summary>
        /// subclass must add comment
        /// </summary>
        /// <returns></returns>
        public override ArrayList GetOptionalAxisTypes()
        {
            return new ArrayList();
        }

        /// <summary>
        /// subclass must add comment
        /// </summary>
        /// <param name="seriesDrawing"></param>
        /// <param name="index"></param>
        /// <returns></returns>
        public override bool ReconcileSeriesData(SeriesDrawing seriesDrawing, int index)
        {
            Series series = seriesDrawing.GetSeries();
            // Only Y values count for a pie, and the series is reconciled even when it has zero Y
            // values.
            seriesDrawing.MaxDataPoints = series.DataPointCount(SeriesComponent.Y);

            // Will always have a series.
            return true;
        }

        /// <summary>
        /// subclass must add comment
        /// </summary>
        /// <param name="axis"></param>
        /// <param name="seriesDrawingList"></param>
        /// <param name="minValue"></param>
        /// <param name="maxValue"></param>
        /// <param name="points"></param>
        public override void GetAxisData(AxisBase axis, SeriesDrawingCollection seriesDrawingList,
            int startDataPoint, int endDataPoint,
            out double minValue, out double maxValue, out int points)
        {
            // The pie axis is given no value range or point count, so every out is zero.
            minValue = 0d;
            maxValue = 0d;
            points = 0;
        }

        /// <summary>
        /// subclass must add comment
        /// </summary>
        /// <param name="markerType"></param>
        /// <returns></returns>
        public override bool CanMarkerCoexist(MarkerType markerType)
        {
            // Only CurChartType and Pie are accepted. Any other marker gives false, and
            // ReconcileSeriesDrawingProperties then resets that series to CurChartType.
            bool canCoexist = false;
            switch (markerType)
            {
                case MarkerType.CurChartType:
                case MarkerType.Pie:
                    canCoexist = true;
                    break;
            }
            return canCoexist;
        }

        /// <summary>
        /// subclass must add comment
        /// </summary>
        /// <param name="grid"></param>
        /// <param name="seriesDrawingList"></param>
        /// <param name="axisMap"></param>
        /// <param name="visualGridObjList"></param>
        /// <param name="startDataPoint"></param>
        /// <param name="endDataPoint"></param>
        public override void GenerateGridDrawingObjects(Grid grid,
            SeriesDrawingCollection seriesDrawingList, Hashtable axisMap,
            ArrayList visualGridObjList,
            int startDataPoint, int endDataPoint)
        {
            // Need to get a list of 2D pie markers
            ArrayList pieSeries = new ArrayList();

            // Collecting and generating are separate try blocks, so if collecting throws,
            // generation still runs for the series gathered so far.
            try
            {
                foreach (SeriesDrawing sd in seriesDrawingList)
                {
                    if (sd.IsReconciled)
                    {
                        // CurChartType means "use this chart's default", which resolves to Pie
                        // here.
                        MarkerType markerType = sd.MarkerType;
                        if (markerType == MarkerType.CurChartType)
                        {
                            markerType = GetDefaultMarkerType();
                        }

                        switch (markerType)
                        {
                            case MarkerType.Pie:
                                pieSeries.Add(sd);
                                break;
                        }
                    }
                }
            }
            catch (Exception e)
            {
            }
            {
                // Feed pie series info to next level library.
                try
                {
                    // nthSeries is 1-based and goes out with the total, so three pie series
                    // receive 1, 2 and 3 of 3. This implementation does not use them, but
                    // overrides of the protected method receive them.
                    int nthSeries = 1;
                    foreach (SeriesDrawing sd in pieSeries)
                    {
                        this.GenerateGridDrawingObjectForSeries(grid, axisMap,
                            visualGridObjList, sd, nthSeries, pieSeries.Count,
                            startDataPoint, endDataPoint);
                        nthSeries++;
                    }
                }
                catch (Exception e)
                {
                }
            }
        }

        /// <summary>
        /// subclass must add comment
        /// </summary>
        /// <param name="grid"></param>
        /// <param name="axisMap"></param>
        /// <param name="visualGridObjList"></param>
        /// <param name="seriesDrawing"></param>
        /// <param name="nthSeries"></param>
        /// <param name="totalSeries"></param>
        /// <param name="startDataPoint"></param>
        /// <param name="endDataPoint"></param>
        protected virtual void GenerateGridDrawingObjectForSeries(Grid grid, Hashtable axisMap,
            ArrayList visualGridObjList,
            SeriesDrawing seriesDrawing, int nthSeries, int totalSeries,
            int startDataPoint, int endDataPoint)
        {
            // Each series has its own catch, so one failing series does not stop the caller's loop
            // from handling the rest.
            try
            {
                MarkerType markerType = seriesDrawing.MarkerType;
                if (markerType == MarkerType.CurChartType)
                {
                    markerType = GetDefaultMarkerType();
                }

                SeriesMarkerBase smb = null;
                switch (markerType)
                {
                    case MarkerType.Pie:
                        // Series markers other than Pie leave smb null and add nothing.
                        smb = new SeriesMarker2DPie(grid, seriesDrawing, axisMap);
                        break;
                }

                // The marker goes into visualGridObjList only after GenerateDrawingObjects
                // returns, so a marker that throws while generating is never added.
                if (smb != null)
                {
                    smb.GenerateDrawingObjects(startDataPoint, endDataPoint);
                    visualGridObjList.Add(smb);
                }
            }
            catch (Exception e)
            {
            }
        }

        /// <summary>
        /// subclass must add comment
        /// </summary>
        /// <param name="legend"></param>
        /// <param name="seriesDrawingList"></param>
        public override void InstantiateLegendObjects(Legend legend,
            SeriesDrawingCollection seriesDrawingList)
        {
            // The legend uses the grid field set by SetSupportData to reach AxisPie, so that call
            // must come first; each Y data point index j becomes its own legend entry.
            for (int i = 0; i < seriesDrawingList.Count; i++)
            {
                SeriesDrawing firstValidSeries = (SeriesDrawing)seriesDrawingList[i];
                if (firstValidSeries.IsReconciled)
                {
                    for (int j = 0; j < firstValidSeries.GetSeries().DataPointCount(SeriesComponent.Y); j++)
                    {
                        LegendObject lo = new LegendObjectSingleSeries(legend,
                            firstValidSeries, this, j, grid.AxisPie);
                        legend.AddLegendObject(lo);
                    }

                    // Legend entries come from the first reconciled series only; the loop stops
                    // after it even when more pie series exist.
                    break; // Phase 1, ONLY One Pie Series
                }
            }
        }

        /// <summary>
        /// subclass must add comment
        /// </summary>
        /// <param name="seriesDrawing"></param>
        public override void ReconcileSeriesDrawingProperties(SeriesDrawing seriesDrawing)
        {
            try
            {
                // A marker that cannot coexist with a pie is reset to CurChartType before
                // resolving, so such a series ends up configured, and later drawn, as a pie.
                MarkerType markerType = seriesDrawing.MarkerType;

                // CanMarkerCoexist overrides made where the marker type is known.
                if (false == this.CanMarkerCoexist(markerType))
                {
                    seriesDrawing.MarkerType = MarkerType.CurChartType;
                    markerType = seriesDrawing.MarkerType;
                }

                if (markerType == MarkerType.CurChartType)
                {
                    markerType = GetDefaultMarkerType();
                }

                switch (markerType)
                {
                    case MarkerType.Pie:
                        {
                            // These assignments overwrite any pie settings the series already had:
                            // no explode, DoughnutThickness 100, PieSize 90, labels on and symbols
                            // off.
                            seriesDrawing.PieExplodePercent = 0;
                            seriesDrawing.DoughnutThickness = 100;
                            seriesDrawing.PieSize = 90;
                            seriesDrawing.MarkerLabelsOn = true;
                            seriesDrawing.SymbolsOn = false;
                        }
                        break;
                }
            }
            catch (Exception e)
            {
            }
        }

        /// <summary>
        /// subclass must add comment
        /// </summary>
        /// <param name="legendObjPtr"></param>
        /// <param name="seriesMarkerType"></param>
        /// <returns></returns>
        public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
        {
            // Unlike the base class, which always returns a new MarkerIconBase, this returns null
            // for any marker type other than Pie.
            MarkerIconBase returnIcon = null;
            switch (seriesMarkerType)
            {
                // 2D Pie handled in ChartType2DPie
                case MarkerType.Pie:
                    returnIcon = new MarkerIconPie(legendObjPtr);
                    break;
            }
            return returnIcon;
        }

        #endregion Overrides
    }
    #endregion

}
