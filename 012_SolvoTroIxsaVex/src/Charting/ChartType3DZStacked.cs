/*
 * Shared base for the stacked 3D chart types. It makes X and Z categories and gives Y a zero
 * origin. The Y range runs from 0 to the largest sum of clamped positive values at any position.
 * Its own GenerateGridDrawingObjects3D produces no cage, so derived types have to supply the
 * drawing.
 */
using System;
using System.Collections;

using SolvoTro.IxsaVex;
using SolvoTro.IxsaVex.Engine3D;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for ChartType3DZStacked.
	/// </summary>
	[CLSCompliant(true)]
	public class ChartType3DZStacked : ChartType3DBase
	{
		public ChartType3DZStacked()
		{
		}

		public override void ReconcileAxisProperties(Hashtable axisMap)
		{
			base.ReconcileAxisProperties(axisMap);
			Axis3DX axis3DXx = (Axis3DX) axisMap[AxisTypes.X3D];

			if (null != axis3DXx)
			{
				axis3DXx.AxisMode = AxisMode.Category;
			}

			Axis3DY axis3DYy = (Axis3DY) axisMap[AxisTypes.Y3D];

			if (null != axis3DYy)
			{
				axis3DYy.AxisScale = AxisScaleType.ZeroOrigin;
			}

			Axis3DZ axis3DZz = (Axis3DZ) axisMap[AxisTypes.Z3D];

			if (null != axis3DZz)
			{
				axis3DZz.IsGapAligned = true;
				axis3DZz.AxisMode = AxisMode.Category;
			}
		}

		/// <summary>
		/// X is left to the base in category mode, and Z becomes a single category from 0 to 1. Any
		/// other axis gets a minimum of 0 and a stacked maximum.
		/// </summary>
		public override void GetAxisData(AxisBase axis, SeriesDrawingCollection seriesDrawingList, int startDataPoint, int endDataPoint, out double minValue, out double maxValue, out int points)
		{
			minValue = 0;
			maxValue = 0;
			points = 0;

			if (AxisTypes.X3D == axis.GetAxisType())
			{
				axis.AxisMode = AxisMode.Category;
				base.GetAxisData(axis, seriesDrawingList, startDataPoint, endDataPoint, out minValue, out maxValue, out points);
				return;
			}
			else
			{
				if (AxisTypes.Z3D == axis.GetAxisType())
				{
					axis.AxisMode = AxisMode.Category;
					minValue = 0;
					maxValue = 1;
					points = 1;
					return;
				}
			}

			try
			{
				Axis3DY axis3DY = (Axis3DY) axis;
				// BestFit is replaced with ZeroOrigin so that stacks are measured from 0. Other
				// scale settings are kept.
				if (AxisScaleType.BestFit == axis3DY.AxisScale)
					axis3DY.AxisScale = AxisScaleType.ZeroOrigin;

				foreach (SeriesDrawing seriesDrawing in seriesDrawingList)
				{
					if(seriesDrawing.IsReconciled && CanMarkerCoexist(seriesDrawing.MarkerType))
					{
						seriesDrawing.MapToXPrime = false;
						seriesDrawing.MapToYPrime = false;
                        
						//If there are overlaid series in the area, then take the largest value
						if(points < seriesDrawing.MaxDataPoints)
							points = seriesDrawing.MaxDataPoints;
					}
				}

				int iFirstDatapoint, iLastDatapoint, iPointCount;
				// The range is computed from the largest point count among the reconciled series
				// of a compatible marker type.
				CalcDataPointRange(startDataPoint, endDataPoint, points, out iFirstDatapoint, out iLastDatapoint, out iPointCount);

				double[] rgValues = new double[iPointCount];

				for(int n=0; n < iPointCount; n++)
					rgValues[n] = 0;

				// Values are summed at each position with negatives clamped, and hidden points add
				// nothing. For example, series values of 3, -1 and 4 at one point sum to 7.
				foreach (SeriesDrawing seriesDrawing in seriesDrawingList)
				{				
					if(CanMarkerCoexist(seriesDrawing.MarkerType))
					{
						Series series = seriesDrawing.GetSeries();
						for(int n=0; n < iPointCount; n++)
						{
							if(seriesDrawing.IsDataPointVisible(iFirstDatapoint + n))
								rgValues[n] += Math.Max(0, series.GetValue(axis.GetSeriesComponentType(), iFirstDatapoint + n));
						}
					}
				}

				// The maximum stays 0 when there are no points or every sum is 0.
				for(int n=0; n < iPointCount; n++)
				{
					if(maxValue < rgValues[n])
						maxValue = rgValues[n];
				}
			}
			catch(Exception){}
		}	//	end of GetAxisData

		protected override void GenerateGridDrawingObjects3D(ref ChartGenerationContext context, out Marker3DSingleFile marker3DSingleFile)
		{
			// A null cage is returned; every stacked type shown supplies its own override.
			marker3DSingleFile = null;
		}
	}
}
