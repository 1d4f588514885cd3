using System;
using System.Collections;
using System.Drawing;

using SolvoTro.IxsaVex.Engine3D;
using SolvoTro.IxsaVex.SeriesData;


namespace SolvoTro.IxsaVex.Charting
{
	[System.CLSCompliant(true)]
	public abstract class ChartType3DBase:ChartTypeBase
	{
		#region Methods
		public ChartType3DBase()
			: base()
		{
		}

		protected abstract void GenerateGridDrawingObjects3D(
			ref ChartGenerationContext ctx,  
			out Marker3DSingleFile marker3DSingleFile
			);

		// virtual functions to help in Axes management
		public override ArrayList GetRequiredAxisTypes()
		{
			ArrayList requiredAxes = new ArrayList();
			requiredAxes.Add(AxisTypes.X3D);
			requiredAxes.Add(AxisTypes.Y3D);
			requiredAxes.Add(AxisTypes.Z3D);
			return requiredAxes;
		}

		public override ArrayList GetOptionalAxisTypes()
		{
			ArrayList optionalAxes = new ArrayList();
			return optionalAxes;
		}

		public override bool ReconcileSeriesData(SeriesDrawing seriesDrawing, int index)
		{
			Series series = seriesDrawing.GetSeries();
			// The longest of the X, Y and Z components sets the length, e.g. 4, 6 and 5 points
			// give 6.
			int xdata = series.DataPointCount(SeriesComponent.X);
			int ydata = series.DataPointCount(SeriesComponent.Y);
			int zdata = series.DataPointCount(SeriesComponent.Z);
			int xydata = Math.Max(xdata, ydata);
			seriesDrawing.MaxDataPoints = Math.Max(xydata, zdata);
			return true;
		}

		public override void ReconcileSeriesDrawingProperties(SeriesDrawing seriesDrawing)
		{			
			try {
				MarkerType markerType = seriesDrawing.MarkerType;
				// Unlike the polar chart, only the stored type is reset here; no drawing
				// properties are forced.
				if (!CanMarkerCoexist(markerType))
					seriesDrawing.MarkerType = MarkerType.CurChartType;				
			} catch (Exception) {
			}
		}
		#endregion

		#region Object Creation
		public override void GenerateGridDrawingObjects(Grid grid, 
			SeriesDrawingCollection seriesDrawingList, 
			Hashtable axisMap,
			ArrayList visualGridObjList,
			int startDataPoint, int endDataPoint)
		{
			ChartGenerationContext ctx = new ChartGenerationContext(grid, seriesDrawingList, axisMap, 
																	startDataPoint, endDataPoint);
			Transform3DAutoSpecificView transformer; 
			Marker3DSingleFile markerOverall;
			// The driver must run before ResolveTransform, because it creates both the transformer
			// and the overall marker.
			GenerateGridDrawingObjectsDriver(ref ctx, out transformer, out markerOverall);

			// tip the `flat` surface to face the viewer
			markerOverall.ResolveTransform(transformer);

			// track the new Visual Grid Object
			VisualGridObject3D vgo = new VisualGridObject3D(grid, transformer, markerOverall);				
			visualGridObjList.Add(vgo);
		}


		private void GenerateGridDrawingObjectsDriver(ref ChartGenerationContext ctx, 
													  out Transform3DAutoSpecificView transformer, 
													  out Marker3DSingleFile markerOverall)
		{
			// before scaling, check if pareto has been requested and is acceptable
			// this is done here, because in the base stuff above, it is not known whether
			// the chart type is 3D.  By moving this call to the driver, it can then 
			// proceed irrespective of the chart type.
			AdjustForParetoIfNecessary(ref ctx);

			// extract from the Grid's cage towards which direction is the camera
			float theta = ctx.Grid.Cage.Rotation.YAxisRotation;
			float phi = ctx.Grid.Cage.Rotation.XAxisRotation;
			float gamma = ctx.Grid.Cage.Rotation.ZAxisRotation;
			Projection projection = ctx.Grid.Cage.Rotation.ProjectionType;
			
			// generate markers, i.e. boxes, then add them to the chart's cage
			Marker3DSingleFile markerCageInner;
			// Markers are built before scaling, because the scale and the outer cage are measured
			// from the inner cage.
			GenerateGridDrawingObjects3D(ref ctx, out markerCageInner);

			// drawing area is in Client Coordinates, which are simply device units
			// derive the scale directive necessary promise that there is data
			// on each surface of the cage
			
			// is there any opaque visual evidence?  z-axis is a special case
			RectangleF rectViewport = ctx.Grid.GetAxisRectangle();
			Pt3D ptScale;
			SetAxisScalingFactor(ref ctx, ref rectViewport, out ptScale);

			// sanity check on factors, guard against infinity and division by 0
			Rect3D outerCage = null; 
			// A zero, negative or float.MaxValue factor means an axis has no usable extent, so the
			// outer cage and labels are skipped and the inner cage is used alone.
			bool bHasContent = ptScale.X > 0 && ptScale.X < float.MaxValue && 
							   ptScale.Y > 0 && ptScale.Y < float.MaxValue && 
							   ptScale.Z > 0 && ptScale.Z < float.MaxValue;
			if (bHasContent) {
				// we'll need an outer cage of (0, 255, 255) for debugging visual cues
				// the purpose for the outer cage is to create a larger `hull` which
				// will encompass other markers which could reside too close 
				Marker3DCageHugger markerCageOuter = CreateOuterCage(ref ctx, 
											ref rectViewport, 
											markerCageInner, 
											ref ptScale);

				// attach the wall decorations based on the `outer cage` dimensions, 
				// this will result in a larger hugger
				markerCageInner.SetHugger(markerCageOuter.GetRect3DHugger());

				// combine the inner cage with the hug
				outerCage = markerCageOuter;

				// overall consists of helper markers which denote axes names and anchor
				// a third marker which records the "silhoutte" against the rotation transform
				// the rotation transform will ideally be derived based on this compound marker
				markerOverall = CreateOverall3Digure(ref ctx, 
													 ref rectViewport, 
													 ref ptScale, 
													 markerCageInner, 
													 markerCageOuter);
			} else { // no content
				// add the cage as the single primary marker
				outerCage = markerCageInner;

				// overall consists of helper markers which denote axes names and anchor
				// a third marker which records the "silhoutte" against the rotation transform
				// the rotation transform will ideally be derived based on this compound marker
				markerOverall = markerCageInner;
			}

			// the render transform controls which face of the cage faces the
			// camera, since the ctx is passed, transform state is naturally cached there
			transformer = new Transform3DAutoSpecificView(theta, phi, gamma, projection, outerCage, rectViewport, ptScale); 
			ctx.SetTransformer(transformer);
		}

		virtual protected void SetAxisScalingFactor(ref ChartGenerationContext ctx, ref RectangleF rectViewport, out Pt3D ptScale)
		{
			// pathological vgap/hgap combinations (i.e. w/h<0) should never happen because
			// cage generation (which occurs prior, caps the padding appropriately
			float viewportEffHeight = rectViewport.Height - ctx.Grid.Cage.WallThickness;
			float viewportEffWidth = rectViewport.Width - ctx.Grid.Cage.WallThickness;
			// This stretches X so the cage's aspect ratio matches the viewport while Y stays fixed
			// at 1. With a 400x200 effective viewport and XExtent 10, YExtent 5, sx =
			// 400*5/(200*10) = 1.
			float sx = viewportEffWidth * ctx.YExtent / (viewportEffHeight * ctx.XExtent);
			// Depth follows the X scale times the bar depth-to-width ratio, so a 0.5 ratio makes
			// sz half of sx.
			float sz = sx * ctx.ZAxis3D.BarDepthToWidthRatio;
			ptScale = new Pt3D(sx, 1, sz);
		}

		static protected void SetAxisScalingFactorHorzDefault(ref ChartGenerationContext ctx, ref RectangleF rectViewport, out Pt3D ptScale)
		{
			// pathological vgap/hgap combinations (i.e. w/h<0) should never happen because
			// cage generation (which occurs prior, caps the padding appropriately
			float viewportEffHeight = rectViewport.Height - ctx.Grid.Cage.WallThickness;
			float viewportEffWidth = rectViewport.Width - ctx.Grid.Cage.WallThickness;
			// In this horizontal variant X stays at 1 and Y is stretched instead. With the same
			// 400x200 viewport and extents 10, 5, sy = 200*5/(400*10) = 0.25.
			float sy = viewportEffHeight * ctx.YExtent / (viewportEffWidth * ctx.XExtent);
			float sz = sy * ctx.ZAxis3D.BarDepthToWidthRatio;
			ptScale = new Pt3D(1, sy, sz);
		}

		protected Marker3DCageHugged CreateCage(ref ChartGenerationContext ctx, AxisOrientation axisOrientation)
		{
			// create the cage
			Marker3DCageHugged retVal = new Marker3DCageHugged(new Pt3D(ctx.XExtentMin, ctx.YExtentMin, ctx.ZExtentMin), 
													ctx.XExtent, ctx.YExtent, ctx.ZExtent, axisOrientation, 
													ref ctx
													);
			// Each wall's inner and outer faces follow that wall's visibility flag together.
			retVal.EnableInteriors(true);
			retVal.IncludeSurface(Surface.Bottom, Side.Interior, grid.Cage.WallBottom.IsVisible);
			retVal.IncludeSurface(Surface.Bottom, Side.Exterior, grid.Cage.WallBottom.IsVisible);
			retVal.IncludeSurface(Surface.Back,   Side.Interior, grid.Cage.WallBack.IsVisible);
			retVal.IncludeSurface(Surface.Back,   Side.Exterior, grid.Cage.WallBack.IsVisible);
			retVal.IncludeSurface(Surface.Right,  Side.Interior, grid.Cage.WallRight.IsVisible);
			retVal.IncludeSurface(Surface.Right,  Side.Exterior, grid.Cage.WallRight.IsVisible);
			retVal.IncludeSurface(Surface.Front,  Side.Interior, grid.Cage.WallFront.IsVisible);
			retVal.IncludeSurface(Surface.Front,  Side.Exterior, grid.Cage.WallFront.IsVisible);
			retVal.IncludeSurface(Surface.Left,   Side.Interior, grid.Cage.WallLeft.IsVisible);
			retVal.IncludeSurface(Surface.Left,   Side.Exterior, grid.Cage.WallLeft.IsVisible);
			retVal.IncludeSurface(Surface.Top,    Side.Interior, grid.Cage.WallTop.IsVisible);
			retVal.IncludeSurface(Surface.Top,    Side.Exterior, grid.Cage.WallTop.IsVisible);
			return retVal;
		}

		static protected float DevToLogUnits(
			ref ChartGenerationContext ctx,
			ref RectangleF rectViewport,
			ref Pt3D ptScale,
			Marker3DSingleFile markerCageInner,
			float unitsDev,
			AxisOrientation axisOrientation)
		{
			float unitsLog = 1; // default for z
			// The axis whose scale is exactly 1 is the reference, and device units are converted
			// along it. The first of X and Y that equals 1 wins; if neither does, the result stays
			// at its default of 1.
			if (ptScale.X == 1) {
				unitsLog = markerCageInner.Width * unitsDev / (rectViewport.Width - ctx.Grid.Cage.WallThickness);
			} else if (ptScale.Y == 1) {					
				// Worked example: a cage height of 5 across 200 device pixels turns 10 pixels into
				// 5*10/200 = 0.25 logical units.
				unitsLog = markerCageInner.Height * unitsDev / (rectViewport.Height - ctx.Grid.Cage.WallThickness);
			}

			// set up 3 Rects, each has a different length 
			switch (axisOrientation) {
				case AxisOrientation.xAxis:
					// Dividing by the axis scale gives a length that comes out at the requested
					// device size once that axis is scaled.
					unitsLog /= ptScale.X;
					break;
				case AxisOrientation.yAxis:
					unitsLog /= ptScale.Y;
					break;
				case AxisOrientation.zAxis:
					unitsLog /= ptScale.Z;
					break;
			}
			// Negative results are clamped to 0 so label boxes and offsets never turn inside out.
			unitsLog = Math.Max(0, unitsLog);
			return unitsLog;
		}

		protected Marker3DCageHugger CreateOuterCage(
			ref ChartGenerationContext ctx,
			ref RectangleF rectViewport,
			Marker3DSingleFile markerCageInner, 
			ref Pt3D ptScale
			)
		{
			// Only the reference axis, the one whose scale is 1, sets the wall thickness in
			// logical units; the hugger uses that value for its padding.
			float unitsLog = 1; // Interior is entirely collapsed in a given dimension
			if (ptScale.X == 1) {
				unitsLog = DevToLogUnits(ref ctx, ref rectViewport, ref ptScale, markerCageInner, 
					ctx.Grid.Cage.WallThickness, AxisOrientation.xAxis);
			} else if (ptScale.Y == 1) {					
				unitsLog = DevToLogUnits(ref ctx, ref rectViewport, ref ptScale, markerCageInner, 
					ctx.Grid.Cage.WallThickness, AxisOrientation.yAxis);
			}

			Marker3DCageHugger retVal = new Marker3DCageHugger(ref ctx, markerCageInner, unitsLog, ref ptScale);
			return retVal;
		}

		protected Marker3DSingleFile CreateOverall3Digure(
			ref ChartGenerationContext ctx,
			ref RectangleF rectViewport,
			ref Pt3D ptScale,
			Marker3DSingleFile markerCageInner, 
			Marker3DCageHugger markerCageOuter)
		{
			Rect3D rectInner = markerCageInner;			
			Rect3D rectOuter = markerCageOuter;

			// Create the left axis label
			Marker3DLabelHost labelHostLeft = new Marker3DLabelHost(rectOuter.GetOrigin(), rectInner.GetWidth(), 
									DevToLogUnits(ref ctx, ref rectViewport, ref ptScale, markerCageInner, 
													10, 
													AxisOrientation.yAxis), 
									DevToLogUnits(ref ctx, ref rectViewport, ref ptScale, markerCageInner, 
													3, 
													AxisOrientation.zAxis), 
									ctx, AxisOrientation.xAxis);
			Pt3D ptTranslateLeft = new Pt3D(rectInner.GetOrigin().X - rectOuter.GetOrigin().X,
											-(labelHostLeft.Height + 
												DevToLogUnits(ref ctx, ref rectViewport, ref ptScale, markerCageInner, 
																ctx.XAxis3D.LabelOffset, 
																AxisOrientation.yAxis)), 
											rectOuter.GetDepth() + 
												DevToLogUnits(ref ctx, ref rectViewport, ref ptScale, markerCageInner, 
																ctx.XAxis3D.LabelOffset, 
																AxisOrientation.zAxis)
											);
			labelHostLeft.Translate(ref ptTranslateLeft);
			// The closest-vertex anchor sits at the front of the outer cage and holds the left
			// label.
			Marker3DClosestVertex closestVertexLeft = new Marker3DClosestVertex(rectOuter.GetOrigin(), 
									rectOuter.GetWidth(), rectOuter.GetHeight(), rectOuter.GetDepth());
			ptTranslateLeft = new Pt3D(0, 0, rectOuter.GetDepth());
			closestVertexLeft.Translate(ref ptTranslateLeft);
			closestVertexLeft.AddEncompass(labelHostLeft);

			Marker3DSingleFile overallFigure = new Marker3DSingleFile(AxisOrientation.zAxis);
			overallFigure.AddEncompass(labelHostLeft);
			overallFigure.AddEncompass(markerCageOuter);

			// Create the bottom label
			Marker3DLabelHost labelHostBottom = new Marker3DLabelHost(rectOuter.GetOrigin(), 
									DevToLogUnits(ref ctx, ref rectViewport, ref ptScale, markerCageInner, 
													10, 
													AxisOrientation.xAxis),
									rectInner.GetHeight(), 
									DevToLogUnits(ref ctx, ref rectViewport, ref ptScale, markerCageInner, 
													3, 
													AxisOrientation.zAxis),
									 ctx, AxisOrientation.yAxis);
			Pt3D ptTranslateBottom = new Pt3D(
											-(DevToLogUnits(ref ctx, ref rectViewport, ref ptScale, markerCageInner, 
															ctx.YAxis3D.LabelOffset, 
															AxisOrientation.xAxis) + 
												labelHostBottom.Width),
											rectInner.GetOrigin().Y - rectOuter.GetOrigin().Y,
											rectOuter.GetDepth() + 
												DevToLogUnits(ref ctx, ref rectViewport, ref ptScale, markerCageInner, 
																ctx.YAxis3D.LabelOffset, 
																AxisOrientation.zAxis)
											);
			labelHostBottom.Translate(ref ptTranslateBottom);
			Marker3DClosestVertex closestVertexBottom = new Marker3DClosestVertex(rectOuter.GetOrigin(), 
				rectOuter.GetWidth(), rectOuter.GetHeight(), rectOuter.GetDepth());
			// This uses overallFigure.Width as it stands after the left label and outer cage were
			// added, so the statements must stay in this order.
			ptTranslateBottom = new Pt3D(-(overallFigure.Width), 0, 0);
			closestVertexBottom.Translate(ref ptTranslateBottom);
			closestVertexBottom.AddEncompass(labelHostBottom);

			// Create the right axis label
			Marker3DLabelHost labelHostRight = new Marker3DLabelHost(rectOuter.GetOrigin(), 
									DevToLogUnits(ref ctx, ref rectViewport, ref ptScale, markerCageInner, 
													3, 
													AxisOrientation.xAxis),
									DevToLogUnits(ref ctx, ref rectViewport, ref ptScale, markerCageInner, 
													10, 
													AxisOrientation.yAxis),
									rectInner.GetDepth(), ctx, AxisOrientation.zAxis);
			Pt3D ptTranslateRight = new Pt3D(
											DevToLogUnits(ref ctx, ref rectViewport, ref ptScale, markerCageInner, 
															ctx.ZAxis3D.LabelOffset, 
															AxisOrientation.xAxis) + markerCageOuter.Width,
											-DevToLogUnits(ref ctx, ref rectViewport, ref ptScale, markerCageInner, 
															ctx.ZAxis3D.LabelOffset, 
															AxisOrientation.yAxis) - 
												labelHostRight.Height,											
											rectInner.GetOrigin().Z - rectOuter.GetOrigin().Z
											);
			labelHostRight.Translate(ref ptTranslateRight);
			Marker3DClosestVertex closestVertexRight = new Marker3DClosestVertex(
						rectOuter.GetOrigin(), rectOuter.GetWidth(), rectOuter.GetHeight(), rectOuter.GetDepth());
			ptTranslateRight = new Pt3D(overallFigure.Width, 0, 0);
			closestVertexRight.Translate(ref ptTranslateRight);
			closestVertexRight.AddEncompass(labelHostRight);

			// return the composite of the parts
			Marker3DSingleFile retVal = new Marker3DSingleFile(AxisOrientation.xAxis);
			retVal.AddEncompass(overallFigure);
			retVal.AddEncompass(closestVertexBottom);
			retVal.AddEncompass(closestVertexRight);
			return retVal;
		}
		#endregion

		#region Helper Functions
		private void AdjustForParetoIfNecessary(ref ChartGenerationContext ctx)
		{
			Axis3DX xAxis = (Axis3DX)ctx.AxisMap[AxisTypes.X3D];
			// Old sorted indices are cleared on every pass, so turning Pareto off or leaving
			// category mode takes effect at once.
			xAxis.ClearSortedDataPoints();
			if (xAxis.IsPareto && xAxis.AxisMode == AxisMode.Category && ctx.SeriesDrawingList.Count > 0) {
				int ptStart = 0;
				int ptEnd = 0;
				int ptCount = 0;
				// Only the first series decides the Pareto order, using its Y values over its
				// clamped range.
				ctx.SeriesDrawingList.GetSeriesDrawing(0).CalcDataPointRange( 
					ctx.StartDataPoint, ctx.EndDataPoint, out ptStart, out ptEnd, out ptCount);				
				DataPointSorter sorter = new DataPointSorter();
				int[] indexArray = null;
				indexArray = sorter.Sort( ctx.SeriesDrawingList.GetSeriesDrawing(0).GetSeries(), 
					SeriesComponent.Y, ptStart, ptEnd);
				// ptStart is passed with the indices because the sorted indices cover only the
				// visible range.
				xAxis.SetSortedDataPoints(indexArray, ptStart);
			}
		}

		public override void GetAxisData(AxisBase axis, SeriesDrawingCollection seriesDrawingList, 
			int startDataPoint, int endDataPoint, 
			out double minValue, out double maxValue, 
			out int points)
		{
			minValue = 0; maxValue = 0; points = 0;

			try {
				bool haveSeriesBeenScanned = true;

				// loop thru each series to determine the following
				// a) max# of data points across all series
				// b) min & max values
				foreach (SeriesDrawing seriesDrawing in seriesDrawingList) {
					if (seriesDrawing.IsReconciled && axis.DoesSeriesBelongToAxis(seriesDrawing)) {
						// get max # of data points
						if (points < seriesDrawing.MaxDataPoints) 
							points = seriesDrawing.MaxDataPoints;

						Series series = seriesDrawing.GetSeries();
						if (series != null) {	
							// get min & max values
							double seriesMin = 0, seriesMax = 0;
							int realStartDataPoint = 0, realEndDataPoint = 0;
							int realPointsMax = 0;
							CalcDataPointRange(startDataPoint, endDataPoint, points,
								out realStartDataPoint, out realEndDataPoint, 
								out realPointsMax);
							series.FindMinMaxValues(axis.GetSeriesComponentType(),
								realStartDataPoint, realEndDataPoint,
								out seriesMin, out seriesMax);

							if (haveSeriesBeenScanned) {
								minValue = seriesMin;
								maxValue = seriesMax;
								haveSeriesBeenScanned = false;
							} else {
								if (minValue > seriesMin)
									minValue = seriesMin;
								if (maxValue < seriesMax)
									maxValue = seriesMax;					
							}
						}						
					}					
				}
			} catch (Exception) {
			}
		}
		#endregion

		#region Marker Icon functions
		public override MarkerIconBase CreateMarkerIcon(LegendObject legendObjPtr, MarkerType seriesMarkerType)
		{
			// 3D charts return a plain base icon whatever the marker type.
			MarkerIconBase retVal = new MarkerIconBase();
			return retVal;
		}
		#endregion
	}
}
