namespace SolvoTro.IxsaVex.Charting
{
    #region Using directives

    using System;
    using System.Collections;
    using System.Xml.Schema;

    using SolvoTro.IxsaVex;
    using SolvoTro.IxsaVex.Charting;
    using SolvoTro.IxsaVex.Engine3D;
    using SolvoTro.IxsaVex.SeriesData;

    using SolvoTro;

    #endregion

    [CLSCompliant(true)]
    public class ChartTypeBase
    {
        /// <summary>
        /// The seriesDrawingList instance variable is the set of SeriesDrawing that is held in collection class
        /// SeriesDrawingList. When previously a ChartType object was created, it was done so with access to the Grid which
        /// it was associated, so it could access the Grid to get access to the SeriesDrawingList. This was removed to make
        /// things more genereal, and thus the SeriesDrawingList variable was added. This variable, and its associated grid,
        /// are the only two variables that are accessed by the ChartType base class methods.(Ive been meaning to note this
        /// for awhile!). If a method is called in the ChartType code during the generation of charts that attempts to use
        /// other class variables that are used sometimes but not always, may cause a null exception. Previously, these
        /// variables were always initalized becuase the constructor demanded a Grid to be insterted which once popualted itself
        /// with initilzed values
        /// </summary>
        internal SeriesDrawingCollection seriesDrawingList = null;
        /// <summary>
        /// This variable holds the Grid instance used by a particlar ChartType instance. This was moved from the ChartType
        /// constructors to make the methods of ChartType more generalized, and removed once the new static method
        /// CreateChartType was created. If not set, the methods in the chart types which use this variable will throw null
        /// exceptions.
        /// </summary>
        internal Grid grid = null;

        public ChartTypeBase()
        {
        }

        #region General
        public void SetSupportData(SeriesDrawingCollection swl, Grid gr)
        {
            this.seriesDrawingList = swl;
            this.grid = gr;
        }

        /// <summary>
        /// returns a subclassing version of a ChartType class based on the input given
        /// </summary>
        /// <param name="chartType"></param>
        /// <returns></returns>
        static public ChartTypeBase CreateChartType(ChartType chartType)
        {
            ChartTypeBase chartTypeInstance = null;
            // Chart types not listed here, including Unset, return null; callers must check before
            // use.
            switch (chartType)
            {
                case ChartType.Bar2D:
                    chartTypeInstance = new ChartTypeCommon2DBar();
                    break;
                case ChartType.Scatter2D:
                    chartTypeInstance = new ChartTypeCommon2DScatter();
                    break;
                case ChartType.Line2D:
                    chartTypeInstance = new ChartTypeCommon2DLine();
                    break;
                case ChartType.Area2D:
                    chartTypeInstance = new ChartTypeCommon2DArea();
                    break;
                case ChartType.BarStacked2D:
                    chartTypeInstance = new ChartTypeCommon2DBarStacked();
                    break;
                case ChartType.BarStackedPercent2D:
                    chartTypeInstance = new ChartTypeCommon2DBarStackedPercent();
                    break;
                case ChartType.BarStackedFloating2D:
                    chartTypeInstance = new ChartTypeCommon2DBarStackedFloating();
                    break;
                case ChartType.AreaStacked2D:
                    chartTypeInstance = new ChartTypeCommon2DAreaStacked();
                    break;
                case ChartType.AreaStackedFloating2D:
                    chartTypeInstance = new ChartTypeCommon2DAreaStackedFloating();
                    break;
                case ChartType.AreaStackedPercent2D:
                    chartTypeInstance = new ChartTypeCommon2DAreaStackedPercent();
                    break;
                case ChartType.Volume2D:
                    chartTypeInstance = new ChartTypeCommon2DVolume();
                    break;
                case ChartType.Range2D:
                    chartTypeInstance = new ChartTypeCommon2DRange();
                    break;
                case ChartType.HighLow2D:
                    chartTypeInstance = new ChartTypeCommon2DHighLow();
                    break;
                case ChartType.CandleStick2D:
                    chartTypeInstance = new ChartTypeCommon2DCandleStick();
                    break;
                case ChartType.Bubble2D:
                    chartTypeInstance = new ChartTypeCommon2DBubble();
                    break;
                case ChartType.Bar2DHorizontal:
                    chartTypeInstance = new ChartTypeCommon2DBarHorz();
                    break;
                case ChartType.Polar2D:
                    chartTypeInstance = new ChartType2DPolar();
                    break;
                case ChartType.BarStacked2DHorizontal:
                    chartTypeInstance = new ChartTypeCommon2DBarStackedHorz();
                    break;
                case ChartType.BarStackedPercent2DHorizontal:
                    chartTypeInstance = new ChartTypeCommon2DBarStackedPercentHorz();
                    break;
                case ChartType.BarStackedFloating2DHorizontal:
                    chartTypeInstance = new ChartTypeCommon2DBarStackedFloatingHorz();
                    break;
                case ChartType.Pie2D:
                    chartTypeInstance = new ChartType2DPie();
                    break;
                case ChartType.BarZCluster3D:
                    chartTypeInstance = new ChartType3DBarZCluster();
                    break;
                case ChartType.BarSimple3D:
                    chartTypeInstance = new ChartType3DBarSimple();
                    break;
                case ChartType.Area3D:
                    chartTypeInstance = new ChartType3DArea();
                    break;
                case ChartType.AreaStacked3D:
                    chartTypeInstance = new ChartType3DAreaStacked();
                    break;
                case ChartType.AreaStackedPercent3D:
                    chartTypeInstance = new ChartType3DAreaStackedPercent();
                    break;
                case ChartType.BarStacked3D:
                    chartTypeInstance = new ChartType3DBarStacked();
                    break;
                case ChartType.Line3D:
                    chartTypeInstance = new ChartType3DLine();
                    break;
                case ChartType.Surface3D:
                    chartTypeInstance = new ChartType3DSurface();
                    break;
                case ChartType.BarSimple3DHorizontal:
                    chartTypeInstance = new ChartType3DBarSimpleHorz();
                    break;
                case ChartType.BarStacked3DHorizontal:
                    chartTypeInstance = new ChartType3DBarStackedHorz();
                    break;
                case ChartType.Pie3D:
                    chartTypeInstance = new ChartType3DPie();
                    break;
                case ChartType.Scatter3D:
                    chartTypeInstance = new ChartType3DScatter();
                    break;
                case ChartType.BarZCluster3DHorizontal:
                    chartTypeInstance = new ChartType3DBarZClusterHorz();
                    break;
                case ChartType.BarStackedFloating3D:
                    chartTypeInstance = new ChartType3DBarStackedFloating();
                    break;
                case ChartType.BarStackedFloating3DHorizontal:
                    chartTypeInstance = new ChartType3DBarStackedFloatingHorz();
                    break;
                case ChartType.BarStackedPercent3D:
                    chartTypeInstance = new ChartType3DBarStackedPercent();
                    break;
                case ChartType.BarStackedPercent3DHorizontal:
                    chartTypeInstance = new ChartType3DBarStackedPercentHorz();
                    break;
            }

            return chartTypeInstance;
        }

        public void CalcDataPointRange(int startDataPoint, int endDataPoint,
            int totalSeriesPoints, out int startAt, out int endAt, out int totalPoints)
        {
            startAt = 0;
            endAt = 0;

            // Any negative bound or a reversed range means use the whole series. Example: start 2,
            // end 100, 10 points gives 2 to 9, 8 points.
            if ((startDataPoint < 0) || (endDataPoint < 0) || (endDataPoint < startDataPoint))
            {
                startAt = 0;
                endAt = totalSeriesPoints - 1;
            }
            else
            {
                startAt = startDataPoint;
                endAt = Math.Min(endDataPoint, totalSeriesPoints - 1);
            }

            // With zero series points and a default range this is -1 to -1... endAt is -1 and the
            // count is 0; a start beyond the series end gives a negative count.
            totalPoints = endAt - startAt + 1;
        }

        /// <summary>
        /// Become aware of each series and associate the dependable data point
        /// </summary>
        public void ReconcileDataForAll(SeriesDrawingCollection seriesDrawingList)
        {
            // Any exception stops the loop silently, leaving later series with their previous
            // reconciled state.
            try
            {
                IEnumerator enumerator = seriesDrawingList.GetEnumerator();
                int index = 0;
                while (enumerator.MoveNext())
                {
                    SeriesDrawing seriesDrawing = (SeriesDrawing)enumerator.Current;

                    // Only series already passing reconciliation are checked again, so a failed
                    // series is never brought back here; use ReconcileSeriesDrawingList for that.
                    if (seriesDrawing.IsReconciled)
                    {
                        seriesDrawing.IsReconciled = ReconcileSeriesData(seriesDrawing, index);
                    }

                    ++index;
                }
            }
            catch (Exception e)
            {
            }
        }

        /// <summary>
        /// Instantiate the objects necessary to populate the legend
        /// </summary>
        public virtual void InstantiateLegendObjects(Legend legend, SeriesDrawingCollection seriesDrawingList)
        {
            foreach (SeriesDrawing sd in seriesDrawingList)
            {
                if (sd.IsReconciled)
                {
                    LegendObject lo = new LegendObject(legend, sd, this);
                    legend.AddLegendObject(lo);
                }
            }
        }

        /// <summary>
        /// Reconciles each series so that once charting is set to go, it wont break on us
        /// </summary>
        /// <param name="seriesDrawingList"></param>
        public void ReconcileSeriesDrawingList(SeriesDrawingCollection seriesDrawingList)
        {
            try
            {
                IEnumerator enumerator = seriesDrawingList.GetEnumerator();
                int index = 0;
                while (enumerator.MoveNext())
                {
                    SeriesDrawing seriesDrawing = (SeriesDrawing)enumerator.Current;

                    // Every series is re-evaluated, and passing ones are reset to this chart
                    // type's default marker, discarding any marker set earlier.
                    seriesDrawing.IsReconciled = ReconcileSeriesData(seriesDrawing, index);
                    if (seriesDrawing.IsReconciled)
                    {
                        seriesDrawing.MarkerType = this.GetDefaultMarkerType();
                    }
                    ++index;
                }
            }
            catch (Exception e)
            {
            }
        }


        /// <summary>
        /// Turns off all the axis, then uses the data that the chart type instance has on what to turn on, and turns those
        /// axis back on
        /// </summary>
        public void ActivateAxis(SeriesDrawingCollection seriesDrawingList, Grid grid)
        {
            // All axes are turned off first so axes left on by a previous chart type do not stay
            // visible.
            grid.DeactivateAllAxis();

            ArrayList requiredAxisTypes = this.GetRequiredAxisTypes();

            grid.ActivateRequiredAxis(requiredAxisTypes);

            // Axis properties are adjusted after activation, from the grid's current map.
            this.ReconcileAxisProperties(grid.GetAxisMap());
        }

        /// <summary>
        /// Calls activateOptionalAxis method with this classes seriesDrawingList and grid variables
        /// </summary>
        public void ActivateOptionalAxis()
        {
            // Uses the fields set by SetSupportData; if that was not called both arguments are
            // null.
            this.ActivateOptionalAxis(this.seriesDrawingList, this.grid);
        }

        /// <summary>
        /// Turns on any axis that both the ChartTypeBase instance DOESNT need, and that the seriesdrawing instance DOES have. This
        /// method is always called by something with the primary seriesdrawing instance and the primary grid instance.
        /// </summary>
        public virtual void ActivateOptionalAxis(SeriesDrawingCollection seriesDrawingList, Grid grid)
        {
        }

        /// <summary>
        /// subclass must add comment
        /// </summary>
        public virtual void ReconcileAxisProperties(Hashtable axisMap)
        {
        }

        /// <summary>
        /// subclass must add comment
        /// </summary>
        public virtual ChartType GetChartType()
        {
            return ChartType.Unset;
        }

        /// <summary>
        /// subclass must add comment
        /// </summary>
        public virtual MarkerType GetDefaultMarkerType()
        {
            return MarkerType.CurChartType;
        }

        /// <summary>
        /// subclass must add comment
        /// </summary>
        public virtual ArrayList GetRequiredAxisTypes()
        {
            return new ArrayList();
        }

        /// <summary>
        /// subclass must add comment
        /// </summary>
        /// <returns></returns>
        public virtual ArrayList GetOptionalAxisTypes()
        {
            return new ArrayList();
        }

        /// <summary>
        /// subclass must add comment
        /// </summary>
        /// <param name="seriesDrawing"></param>
        /// <param name="index"></param>
        /// <returns></returns>
        public virtual bool ReconcileSeriesData(SeriesDrawing seriesDrawing, int index)
        {
            return false;
        }

        /// <summary>
        /// subclass must add comment
        /// </summary>
        /// <param name="seriesDrawing"></param>
        public virtual void ReconcileSeriesDrawingProperties(SeriesDrawing seriesDrawing)
        {
        }

        /// <summary>
        /// subclass must add comment
        /// </summary>
        /// <param name="markerType"></param>
        /// <returns></returns>
        public virtual bool CanMarkerCoexist(MarkerType markerType)
        {
            return false;
        }

        #endregion General

        #region Draw Grid
        /// <summary>
        /// subclass must add comment
        /// </summary>
        public virtual void GenerateGridDrawingObjects(Grid grid,
            SeriesDrawingCollection seriesDrawingList,
            Hashtable axisMap, ArrayList visualGridObjList,
            int startDataPoint, int endDataPoint)
        {
        }
        #endregion

        #region Axis Specific

        /// <summary>
        /// subclass must add comment
        /// </summary>
        /// <param name="axis"></param>
        /// <param name="seriesDrawingList"></param>
        /// <param name="minDataPoint"></param>
        /// <param name="maxDataPoint"></param>
        /// <param name="minValue"></param>
        /// <param name="maxValue"></param>
        /// <param name="points"></param>
        public virtual void GetAxisData(AxisBase axis, SeriesDrawingCollection seriesDrawingList,
            int minDataPoint, int maxDataPoint,
            out double minValue, out double maxValue, out int points)
        {
            minValue = 0d;
            maxValue = 0d;
            points = 0;
        }

        /// <summary>
        /// subclass must add comment
        /// </summary>
        /// <param name="axis"></param>
        /// <param name="seriesDrawingList"></param>
        /// <returns></returns>
        public virtual bool DoesContainSideBySideBars(AxisBase axis,
            SeriesDrawingCollection seriesDrawingList)
        {
            return false;
        }

        #endregion Axis Specific

        #region Marker Work

        /// <summary>
        /// The nasty problem is supporting instantion of generics. So. We will overriding for 10s of charts
        /// and creating 10s of marker type subclass and will need to maintain 4 methods in each of them.
        /// </summary>
        /// <param name="legendObjPtr"></param>
        /// <param name="seriesMarkerType"></param>
        /// <returns></returns>
        public virtual MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
        {
            return new MarkerIconBase();
        }


        #endregion Marker Work
    }
}
