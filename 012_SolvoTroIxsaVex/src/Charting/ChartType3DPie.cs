using System;
using System.Collections;
using SolvoTro.IxsaVex.Engine3D;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// ChartType3DPie encapsulates a pie chart in 3D.
	/// </summary>
	[CLSCompliant(true)]
	internal class ChartType3DPie : ChartTypeBase
	{
		public ChartType3DPie() : base()
		{
		}

		public override ChartType GetChartType()
		{
			return ChartType.Pie3D;
		}

		public override MarkerType GetDefaultMarkerType()
		{
			return MarkerType.Pie;
		}

		/// <summary>
		/// A pie needs only the pie axis, and it has no optional axes.
		/// </summary>
		public override ArrayList GetRequiredAxisTypes()
		{
			ArrayList ret = new ArrayList();
			ret.Add(AxisTypes.Pie);

			return ret;
		}

		public override ArrayList GetOptionalAxisTypes()
		{
			ArrayList ret = new ArrayList();

			return ret;
		}

		public override bool ReconcileSeriesData(SeriesDrawing seriesDrawing, int index)
		{
			Series s = seriesDrawing.GetSeries();

			// MaxDataPoints is set to the number of Y values in the series. Every series is
			// accepted.
			seriesDrawing.MaxDataPoints = s.DataPointCount(SeriesComponent.Y);

			return true;
		}

		public override void GetAxisData(AxisBase axis, SeriesDrawingCollection seriesDrawingList, int startDataPoint, int endDataPoint, 
			out double minValue, out double maxValue, out int points)
		{
			// A pie has no value axes, so the range and the point count are always zero.
			minValue = 0.0;
			maxValue = 0.0;						
			points = 0;
		}

		public override bool CanMarkerCoexist(MarkerType markerType)
		{
			bool ret = false;
			
			switch(markerType)
			{
				case MarkerType.CurChartType: ret = true; break;
				case MarkerType.Pie: ret = true; break;
			}

			return ret;
		}

		public override void GenerateGridDrawingObjects(Grid grid, SeriesDrawingCollection seriesDrawingList, 
			Hashtable axisMap, ArrayList visualGridObjList, int startDataPoint, int endDataPoint)
		{
			ArrayList list = new ArrayList();
			try
			{
				foreach(SeriesDrawing s in seriesDrawingList)
				{
					if(s.IsReconciled)
					{
						MarkerType markerType = s.MarkerType;
						// A series set to the chart default resolves to Pie. Any series that is
						// not a pie after this is not drawn.
						if(MarkerType.CurChartType == markerType)
							markerType = GetDefaultMarkerType(); // get the compatible marker type
						switch(markerType)
						{
							case MarkerType.Pie: list.Add(s); break;
						}
					}
				}
			}
			catch(Exception)
			{}

			try
			{
				// Series are numbered from 1 and passed along with the count of pie series.
				int seriesIndex = 1;
				foreach(SeriesDrawing s in list)
				{
					GenerateGridDrawingObjectForSeries(grid, axisMap, visualGridObjList, s, seriesIndex, list.Count, startDataPoint, endDataPoint); 
					seriesIndex++;
				}
			}
			catch(Exception)
			{}
		}
		protected virtual void GenerateGridDrawingObjectForSeries(Grid grid, Hashtable axisMap, ArrayList visualGridObjList, 
			SeriesDrawing seriesDrawing, int nthSeries, int totalSeries, int startDataPoint, int endDataPoint)
		{
			try
			{
				MarkerType markerType = seriesDrawing.MarkerType;
				if(MarkerType.CurChartType == markerType)
					markerType = GetDefaultMarkerType(); // get the compatible marker type

				SeriesMarkerBase smkr = null;

				switch(markerType)
				{
					case MarkerType.Pie: smkr = new SeriesMarker3DPie(grid, seriesDrawing, axisMap); break;
				}
			
				// A marker type with no pie renderer yields null and is skipped.
				if(smkr != null)		
				{
					smkr.GenerateDrawingObjects(startDataPoint, endDataPoint);
					visualGridObjList.Add(smkr);
				}
			}
			catch(Exception)
			{}
		}

		public override void InstantiateLegendObjects(Legend legend, SeriesDrawingCollection seriesDrawingList)
		{			
			// Pie legend entries are one per slice, not one per series. Only the first reconciled
			// series supplies them.
			for(int i = 0; i < seriesDrawingList.Count; i++)
			{
				SeriesDrawing seriesDrawing = (SeriesDrawing) seriesDrawingList[i];
				if(seriesDrawing.IsReconciled)
				{
					for(int j = 0; j < seriesDrawing.GetSeries().DataPointCount(SeriesComponent.Y); j++)
					{
						legend.AddLegendObject(new LegendObjectSingleSeries(legend, seriesDrawing, this, j, grid.AxisPie));
					}
					break; // only one legend objects needed
				}
			}
		}

		public override void ReconcileSeriesDrawingProperties(SeriesDrawing seriesDrawing)
		{
			try
			{
				// if the current series marker type cannot coexist with the above then use the
				// default type as indicated by the chart type
				// marker type could also be MarkerType.CurChartType
				MarkerType seriesMarkerType = seriesDrawing.MarkerType;
				// An incompatible marker is reset to CurChartType, which resolves to Pie below.
				if(!CanMarkerCoexist(seriesMarkerType))
				{
					seriesDrawing.MarkerType = MarkerType.CurChartType;
					seriesMarkerType = MarkerType.CurChartType;
				}

				// set the default marker type, if not specified
				if(MarkerType.CurChartType == seriesMarkerType)
					seriesMarkerType = GetDefaultMarkerType();
								
				switch(seriesMarkerType)
				{
					// These values are set outright, so any earlier values on the series are
					// overwritten. A thickness of 100 draws a full pie rather than a doughnut.
					case MarkerType.Pie:
						// set default values for properties not set because IxsaVex.NET's default property values 
						// and IxsaVex's default property values may be different or are set to some other value when these properties 
						// are not applicable to the chart type
						seriesDrawing.PieExplodePercent = 0;
						seriesDrawing.DoughnutThickness = 100;
						seriesDrawing.PieSize = 90;
						seriesDrawing.MarkerLabelsOn = true;
						seriesDrawing.SymbolsOn = false;
						break;
				}
			}
			catch(Exception)
			{}
		}

		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			MarkerIconBase ret = null;

			// Only the Pie marker type gets an icon. Any other type returns null.
			switch(seriesMarkerType)
			{
				case MarkerType.Pie:
					ret = new MarkerIconPie(legendObjPtr);
					break;
			}

			return ret;
		}
	}
}
