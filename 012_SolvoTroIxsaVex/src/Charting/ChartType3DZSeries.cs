using System;
using System.Collections;

using SolvoTro.IxsaVex.Engine3D;
using SolvoTro.IxsaVex.SeriesData;


namespace SolvoTro.IxsaVex.Charting
{
	[System.CLSCompliant(true)]
	public class ChartType3DZSeries:ChartType3DBase
	{
		public ChartType3DZSeries():base()
		{
		}

		override public void ReconcileAxisProperties(Hashtable axisMap)
		{
		    // The base settings are applied first so that the forced category modes below always
		    // win.
		    base.ReconcileAxisProperties(axisMap);

			// force the 3D charts x and z axis to AxisMode.Category
			Axis3DX axisX = (Axis3DX)axisMap[AxisTypes.X3D];
			// An axis missing from the map is skipped rather than cast from null and used.
			if (axisX != null)
			{
				axisX.AxisMode = AxisMode.Category;
			}

			Axis3DZ axisZ = (Axis3DZ)axisMap[AxisTypes.Z3D];
			if (axisZ != null)
			{
				axisZ.AxisMode = AxisMode.Category;
			}
		}

		public override void GetAxisData(AxisBase axis, SeriesDrawingCollection seriesDrawingList, 
			int startDataPoint, int endDataPoint, 
			out double minValue, out double maxValue, 
			out int points)
		{
			// force the 3D charts x axis to AxisMode.Category
			if (AxisTypes.X3D == axis.GetAxisType() || AxisTypes.Z3D == axis.GetAxisType())
			{
				axis.AxisMode = AxisMode.Category;
			}
			
			// disable 3dChartZSeries users from setting scales that cross origin
			if (AxisTypes.Z3D == axis.GetAxisType())
			{
				((Axis3DZ)axis).AxisScale = AxisScaleType.ZeroOrigin;
				
				// invent values for the 3D Z-axis
				points = 0;
				minValue = 0.0;
				foreach (SeriesDrawing sd in seriesDrawingList)
				{
					if (sd.IsReconciled)
					{
						points++;
					}
				}
				maxValue = points;

				// if no series are reconciled, then no info is known about the z axis
				// this also affects the (modified) cage drawing and results in no cage
				if (points == 0)
				{
					// With no reconciled series, a 0..10 range of 10 points stands in so the scale
					// stays valid.
					minValue = 0 ;
					maxValue = 10;
					points = 10;
				}
			}
			else
			{
				base.GetAxisData(axis, seriesDrawingList, 
					startDataPoint, endDataPoint, 
					out minValue, out maxValue,
					out points);
			}
		}

		protected override void GenerateGridDrawingObjects3D(
			ref ChartGenerationContext context, 
			out Marker3DSingleFile marker3DSingleFile
			)
		{
			// This type builds no markers, so the driver gets a null inner cage to work with.
			marker3DSingleFile = null;
		}
	}
}
