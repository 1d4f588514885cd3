/*
 * Builds a 3D surface chart from consecutive pairs of reconciled series. Each pair forms one
 * section along Z, and each pair of neighbouring sorted data points within it forms one cell whose
 * top corners take the four Y values. A first pass over all cells finds the smallest and largest
 * four-corner average. The second pass builds the cells and hands each top a 0 to 100 position of
 * its average within that span. Only the outer faces of the whole block are kept, and turning side
 * walls off leaves just the tops; only area markers are accepted, and gap alignment is turned off
 * on the X and Z axes.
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
	/// Summary description for ChartType3DSurface.
	/// </summary>
	[CLSCompliant(true)]
	public class ChartType3DSurface : ChartType3DZSeries
	{
		public ChartType3DSurface()
		{

		}

		public override ChartType GetChartType()
		{
			return ChartType.Surface3D;
		}

		public override MarkerType GetDefaultMarkerType()
		{
			return MarkerType.Area;
		}

		public override bool CanMarkerCoexist(MarkerType markerType)
		{
			bool bReturn = false;

			switch (markerType)
			{
				case MarkerType.CurChartType:
				case MarkerType.Area:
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

		protected override void GenerateGridDrawingObjects3D (ref ChartGenerationContext ctx, out Marker3DSingleFile marker3DSingleFileCage)
		{
			marker3DSingleFileCage = CreateCage (ref ctx, AxisOrientation.zAxis);

			SeriesDrawingCollection myReconciledSeriesDrawings = ctx.SeriesDrawingList.FetchAllReconciledSeriesDrawingObjects();

			int firstDataPoint = ctx.StartDataPoint;
			int lastDataPoint = ctx.EndDataPoint;
			int totalDPCount;

			// The range is threaded through each reconciled series in turn, every call taking the
			// previous call's output as its input, so the final first and last points reflect all
			// of them.
			foreach (SeriesDrawing seriesDrawing in myReconciledSeriesDrawings)
			{
				seriesDrawing.CalcDataPointRange(firstDataPoint, lastDataPoint, out firstDataPoint, out lastDataPoint, out totalDPCount);
			}
			// N series give N - 1 sections, pairing series s with s + 1; with 3 series the loops
			// visit pairs (0,1) and (1,2), and with one series or none no section is built.
			int nSectionsToDo = myReconciledSeriesDrawings.Count - 1;

			// At least two data points are needed to form a cell; otherwise only the empty cage is
			// produced.
			if (lastDataPoint > firstDataPoint)
			{
				// Min and max of the four-corner averages across every cell of every section; the
				// second loop needs them complete before it can normalise any cell.
				float minAvg = float.MaxValue;
				float maxAvg = float.MinValue;

				for (int iSection = 0; iSection <= nSectionsToDo - 1; iSection++)
				{
					SeriesDrawing seriesDrawingA = (SeriesDrawing) myReconciledSeriesDrawings[iSection];
					SeriesDrawing seriesDrawingB = (SeriesDrawing) myReconciledSeriesDrawings[iSection + 1];

					for (int i = firstDataPoint; i < lastDataPoint; i++)
					{
						int j = ctx.XAxis3D.GetSortedDataPoint (i);
						int k = ctx.XAxis3D.GetSortedDataPoint (i + 1);

						float val00, val01, val11, val10, avg;

						val00 = (float) seriesDrawingA.GetSeries().GetValue (SeriesComponent.Y, j);
						val01 = (float) seriesDrawingA.GetSeries().GetValue (SeriesComponent.Y, k);
						val11 = (float) seriesDrawingB.GetSeries().GetValue (SeriesComponent.Y, k);
						val10 = (float) seriesDrawingB.GetSeries().GetValue (SeriesComponent.Y, j);

						avg = (val00 + val01 + val11 + val10) / 4;

						minAvg = Math.Min (minAvg, avg);
						maxAvg = Math.Max (maxAvg, avg);
					}
				}

				int count = 0;
				for (int iSection = 0; iSection <= nSectionsToDo - 1; iSection++)
				{
					SeriesDrawing seriesDrawingA = (SeriesDrawing) myReconciledSeriesDrawings[iSection];
					SeriesDrawing seriesDrawingB = (SeriesDrawing) myReconciledSeriesDrawings[iSection + 1];

					Marker3DSingleFile marker3DSeriesSurfaceParent = ConstructSeriesAndItsSurface (ref ctx, seriesDrawingA,
						seriesDrawingB, firstDataPoint, lastDataPoint, count, 
						myReconciledSeriesDrawings.Count, marker3DSingleFileCage,
						minAvg, maxAvg);

					marker3DSingleFileCage.Add (marker3DSeriesSurfaceParent as Marker3DBar);

					count++;
				}
			}
		}

		protected Marker3DSingleFile ConstructSeriesAndItsSurface (ref ChartGenerationContext ctx, SeriesDrawing seriesDrawingA, SeriesDrawing seriesDrawingB, int startAt, int endAt, int iSection, int iTotalSections, Marker3DSingleFile parent, float min4ptAvg, float max4ptAvg)
		{
			Marker3DSingleFile marker3DSeriesSurfaceParent = parent.CreateSubordindateSection (iSection, (int) ctx.ZExtent, AxisOrientation.xAxis);

			for (int dp = startAt; dp < endAt; dp++)
			{
				int dpA = ctx.XAxis3D.GetSortedDataPoint (dp);
				int dpB = ctx.XAxis3D.GetSortedDataPoint (dp + 1);

				float baseY = marker3DSeriesSurfaceParent.OriginPoint.Y;

				// Each cell is one unit wide along X and one deep along Z, placed at its data
				// point and section number, with the parent section's height.
				Pt3D originStratum = new Pt3D (dp, baseY, iSection);

				Marker3DStackedStratum marker3DStackedStratumSurface = new Marker3DStackedStratum (originStratum, 1, 
					marker3DSeriesSurfaceParent.Height, 1);

				marker3DStackedStratumSurface.EnableInteriors(true);

				// Faces are kept only on the outside of the whole block: Back for the first
				// section, Front for the last (iSection equals iTotalSections - 2, since there is
				// one fewer section than series), Left for the first point and Right for the last;
				// Bottom and Top always.
				marker3DStackedStratumSurface.IncludeSurface (Surface.Bottom, true);
				marker3DStackedStratumSurface.IncludeSurface (Surface.Back, 
					(iSection == 0) ? true : false);
				marker3DStackedStratumSurface.IncludeSurface (Surface.Right, 
					(dp < endAt - 1) ? false : true);

				marker3DStackedStratumSurface.IncludeSurface (Surface.Front, 
					(iSection < iTotalSections - 2) ? false : true);
				marker3DStackedStratumSurface.IncludeSurface (Surface.Left, 
					(dp > startAt) ? false : true);

				marker3DStackedStratumSurface.IncludeSurface (Surface.Top, true);



				if (ctx.Grid.SurfaceChart.SideWalls == false)
				{
					marker3DStackedStratumSurface.IncludeSurface (Surface.Bottom, false);
					marker3DStackedStratumSurface.IncludeSurface (Surface.Back, false);
					marker3DStackedStratumSurface.IncludeSurface (Surface.Right, false);
					marker3DStackedStratumSurface.IncludeSurface (Surface.Front, false);
					marker3DStackedStratumSurface.IncludeSurface (Surface.Left, false);

				}

				// Bottom edges are shared on the sides where a neighbouring cell exists, and a
				// vertical corner edge is shared if either of its two sides has a neighbour, so
				// only the outer corners stay unshared; top edges are never shared. The cell at
				// startAt in section 0 has no back or left neighbour, so BackLeft is not shared.
				bool isBackShared, isRightShared, isFrontShared, isLeftShared;
				isBackShared = (iSection == 0) ? false : true;
				isRightShared = (dp < endAt - 1) ? true : false;
				isFrontShared = (iSection < iTotalSections - 2) ? true : false;
				isLeftShared = (dp > startAt) ? true : false;

				marker3DStackedStratumSurface.SetSharedEdge (Edge.BottomBack, isBackShared);
				marker3DStackedStratumSurface.SetSharedEdge (Edge.BottomRight, isRightShared);
				marker3DStackedStratumSurface.SetSharedEdge (Edge.BottomFront, isFrontShared);
				marker3DStackedStratumSurface.SetSharedEdge (Edge.BottomLeft, isLeftShared);

				marker3DStackedStratumSurface.SetSharedEdge (Edge.BackLeft, (isBackShared ? true : isLeftShared));
				marker3DStackedStratumSurface.SetSharedEdge (Edge.BackRight, (isBackShared ? true : isRightShared));

				marker3DStackedStratumSurface.SetSharedEdge (Edge.FrontRight, isFrontShared ? true : isRightShared);
				marker3DStackedStratumSurface.SetSharedEdge (Edge.FrontLeft, isFrontShared ? true : isLeftShared);

				marker3DStackedStratumSurface.SetSharedEdge (Edge.TopBack, false);
				marker3DStackedStratumSurface.SetSharedEdge (Edge.TopRight, false);
				marker3DStackedStratumSurface.SetSharedEdge (Edge.TopFront, false);
				marker3DStackedStratumSurface.SetSharedEdge (Edge.TopLeft, false);

				float val00, val01, val11, val10;

				// Corner names read series then point: val00 is series A at dpA, val01 is A at
				// dpB, val11 is B at dpB, and val10 is B at dpA.
				val00 = (float) seriesDrawingA.GetSeries().GetValue(SeriesComponent.Y, dpA);
				val01 = (float) seriesDrawingA.GetSeries().GetValue(SeriesComponent.Y, dpB);
				val11 = (float) seriesDrawingB.GetSeries().GetValue(SeriesComponent.Y, dpB);
				val10 = (float) seriesDrawingB.GetSeries().GetValue(SeriesComponent.Y, dpA);

				// Find 4 Point Avg and Normalize...
				float avg = (val00 + val01 + val11 + val10) / 4;
				// Scales the average to 0 to 100 within the span found earlier; with min 2 and max
				// 10, an average of 6 gives 50.
				float ptAvgNormalized = ((avg - min4ptAvg) / (max4ptAvg - min4ptAvg)) * (100);

				Marker3DStratum4ptTop marker3DStratumTop = new Marker3DStratum4ptTop (seriesDrawingA, dpA,
					ctx.Grid.SurfaceChart, ptAvgNormalized);

				// Corner heights are given relative to the section's base Y, in the same corner
				// order as the values above.
				marker3DStackedStratumSurface.AddStratum (marker3DStratumTop as Object,
					val00 - baseY,
					val01 - baseY,
					val11 - baseY,
					val10 - baseY);
				marker3DSeriesSurfaceParent.Add ((Rect3D) marker3DStackedStratumSurface);
			}

			return (marker3DSeriesSurfaceParent);
		}

		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			MarkerIconBase iconBase = new MarkerIconSurface(legendObjPtr);
			return iconBase;
		}
	}
}
