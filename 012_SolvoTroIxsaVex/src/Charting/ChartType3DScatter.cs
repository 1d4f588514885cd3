/*
 * Sets up and builds a 3D scatter chart. It accepts only scatter markers, forces each series to
 * draw symbols without lines or sticks, and turns off gap alignment on the X and Z axes. At
 * generation time a cage oriented along Z is created, and one closest-vertex container spanning
 * the cage collects a symbol for every visible data point of every reconciled series. Coordinates
 * come from the data values, or on index-mode axes from the point number (X) or the series
 * position (Z). The X and Z scale factors then fit those extents to the viewport's aspect against
 * Y.
 */
using System;
using System.Collections;
using System.Drawing;
using SolvoTro.IxsaVex;
using SolvoTro.IxsaVex.SeriesData;
using SolvoTro.IxsaVex.Engine3D;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for ChartType3DScatter.
	/// </summary>
	[CLSCompliant(true)]
	public class ChartType3DScatter : ChartType3DBase
	{
		public ChartType3DScatter()
		{
		}

		public override ChartType GetChartType()
		{
			return ChartType.Scatter3D;
		}

		public override MarkerType GetDefaultMarkerType()
		{
			return MarkerType.Scatter;
		}

		/// <summary>
		/// Only the chart's own type and the scatter marker are accepted; every other marker type
		/// returns false.
		/// </summary>
		public override bool CanMarkerCoexist(MarkerType markerType)
		{
			bool bReturn = false;

			switch (markerType)
			{
				case MarkerType.CurChartType:
				case MarkerType.Scatter:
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

		public override void ReconcileAxisProperties(Hashtable axisMap)
		{
			base.ReconcileAxisProperties(axisMap);

			Axis3DX axisX = (Axis3DX) axisMap[AxisTypes.X3D];

			if (axisX != null)
			{
				axisX.IsGapAligned = false;
			}

			Axis3DZ axisZ = (Axis3DZ) axisMap[AxisTypes.Z3D];

			if (axisZ != null)
			{
				axisZ.IsGapAligned = false;
			}

		}

		
		public override void ReconcileSeriesDrawingProperties(SeriesDrawing seriesDrawing)
		{
			// Any exception, including one from the base call, is caught and discarded; if the
			// base call throws, the three flags below keep their previous values.
			try
			{
				base.ReconcileSeriesDrawingProperties (seriesDrawing);

				//Force Scatter Type
				seriesDrawing.LinesOn		= false;
				seriesDrawing.SymbolsOn		= true;
				seriesDrawing.SticksOn		= false;
			}
			catch (Exception)
			{

			}
		}			

		public override void GetAxisData(AxisBase axis, SeriesDrawingCollection seriesDrawingList, int startDataPoint, int endDataPoint, out double minValue, out double maxValue, out int points)
		{
			// On an index-mode Z axis the range runs from 0 to the number of reconciled series,
			// with one point per series; 3 reconciled series out of 5 give min 0, max 3, points 3.
			// With none reconciled, a default range of 0 to 10 with 10 points is returned.
			if ((AxisTypes.Z3D == axis.GetAxisType ()) &&
				(AxisMode.Index == axis.AxisMode))
			{
				points = 0;
				minValue = 0;
				foreach (SeriesDrawing seriesDrawing in seriesDrawingList)
				{
					if (seriesDrawing.IsReconciled)
					{
						points ++;
					}
				}
				maxValue = points;

				if (points == 0)
				{
					minValue = 0;
					maxValue = 10;
					points = 10;
				}
			}
			else
			{
				base.GetAxisData (axis, seriesDrawingList, startDataPoint, endDataPoint, out minValue, out maxValue, out points);
			}
		}

		protected override void GenerateGridDrawingObjects3D (ref ChartGenerationContext ctx, out Marker3DSingleFile marker3DSingleFileCage)
		{
			marker3DSingleFileCage = CreateCage (ref ctx, AxisOrientation.zAxis);

			// All symbols are added under this one container, sized to the cage, rather than
			// directly under the cage.
			Marker3DClosestVertex marker3DClosestVertexDataPointsParent = new Marker3DClosestVertex (marker3DSingleFileCage.OriginPoint, marker3DSingleFileCage.Width, 
				marker3DSingleFileCage.Height, marker3DSingleFileCage.Depth);

			marker3DSingleFileCage.Add (marker3DClosestVertexDataPointsParent as Marker3DBar);

			// Counts every series in the list, reconciled or not, so in index mode a series' Z
			// coordinate is its position in the full list.
			int iSeriesRelaiveIndex = 0;
			foreach (SeriesDrawing seriesDrawing in ctx.SeriesDrawingList)
			{
				if (seriesDrawing.IsReconciled)
				{
					ConstructSeriesSymbols (ref ctx, seriesDrawing, iSeriesRelaiveIndex, marker3DClosestVertexDataPointsParent);
				}
				iSeriesRelaiveIndex++;
			}
		}

		private void ConstructSeriesSymbols (ref ChartGenerationContext ctx, SeriesDrawing seriesDrawing, int iSeries, Marker3DClosestVertex Parent)
		{
			int firstDataPoint, lastDataPoint, totalDPCount;
			seriesDrawing.CalcDataPointRange(ctx.StartDataPoint, ctx.EndDataPoint, out firstDataPoint, out lastDataPoint, out totalDPCount);

			// A NaN point means there is no previous point; it is reset at each invisible data
			// point so the next symbol has no predecessor after a gap.
			Pt3D previousPoint = new Pt3D(float.NaN, float.NaN, float.NaN);

			for (int fullDP = firstDataPoint; fullDP <= lastDataPoint; fullDP++)
			{
				// Visibility and values are read at the sorted index the X axis maps fullDP to,
				// while in index mode x stays the unsorted position fullDP.
				int indexConvertedFullDP = ctx.XAxis3D.GetSortedDataPoint (fullDP);
				bool isDataPointVisible = seriesDrawing.IsDataPointVisible (indexConvertedFullDP);

				if (!isDataPointVisible)
				{
					previousPoint = new Pt3D(float.NaN, float.NaN, float.NaN);
					continue;
				}

				float x, y, z;

				x = fullDP;
				if (AxisMode.Index != ctx.XAxis3D.AxisMode)
				{
					x = (float) seriesDrawing.GetSeries().GetValue (SeriesComponent.X, indexConvertedFullDP);
				}
				z = iSeries;
				if (AxisMode.Index != ctx.ZAxis3D.AxisMode)
				{
					z = (float) seriesDrawing.GetSeries().GetValue (SeriesComponent.Z, indexConvertedFullDP);
				}
				y = (float) seriesDrawing.GetSeries().GetValue (SeriesComponent.Y, indexConvertedFullDP);

				Pt3D currentPoint = new Pt3D (x, y, z);

				Marker3DSymbol Spot3D = new Marker3DSymbol (currentPoint, previousPoint, ctx.Grid, seriesDrawing, indexConvertedFullDP);

				Parent.Add (Spot3D.GetSpot3DSymbol());

				previousPoint = currentPoint;
			}
		}

		/// <summary>
		/// X and Z scales are taken relative to the viewport aspect and the data extents, and Y is
		/// fixed at 1, as in the base class.
		/// </summary>
		protected override void SetAxisScalingFactor(ref ChartGenerationContext ctx, ref RectangleF rectViewport, out Pt3D ptScale)
		{
			// Example: a 410 by 210 viewport with wall thickness 10 gives 400 by 200; with YExtent
			// 50, XExtent 100 and ZExtent 25, x scale is 400*50/(200*100) = 1 and z scale is
			// 400*50/(200*25) = 4, so X spans 100 against Y's 50, the same 2:1 as the viewport.
			float viewportEffWidth = rectViewport.Width - ctx.Grid.Cage.WallThickness;
			float viewportEffHeight = rectViewport.Height - ctx.Grid.Cage.WallThickness;

			float xScaleFactor = viewportEffWidth * ctx.YExtent / (viewportEffHeight * ctx.XExtent);
			float zScaleFactor  = viewportEffWidth * ctx.YExtent / (viewportEffHeight * ctx.ZExtent);

			ptScale = new Pt3D(xScaleFactor, 1, zScaleFactor);
		}

		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			// The scatter icon is returned whatever marker type is passed.
			MarkerIconBase iconBase = new MarkerIconScatter(legendObjPtr);
			return iconBase;
		}
	}
}
