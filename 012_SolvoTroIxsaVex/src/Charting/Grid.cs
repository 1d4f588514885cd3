/*
 * Acts as a chart grid: it owns a set of axes keyed by AxisTypes, plus cage, surface-chart,
 * limit-line and error-bar settings. GenerateGridDrawingObjects rebuilds three lists of drawing
 * objects from series data, and Paint draws those lists in order inside the grid bounds. Each
 * axis's IsActive flag decides whether it takes part in coordinate preparation, data
 * reconciliation, drawing-object generation and mouse value lookup. Drawing objects work in
 * grid-relative coordinates, so painting translates by Location and hit tests convert chart points
 * with ChartToGridCoords. Settings round-trip through XML in a fixed element order.
 */
namespace SolvoTro.IxsaVex.Charting
{
	using System;
	using System.ComponentModel;
	using System.Collections;
	using System.Xml;
	using System.Drawing;
	using System.Drawing.Drawing2D;
	using System.Windows.Forms;
	using SolvoTro.IxsaVex.SeriesData;
	using System.Web.UI;

	/// <summary>
	/// Grid is a chart object that holds the axes and the grid-level options, and it paints,
	/// hit-tests and serializes all of them as one unit.
	/// </summary>
	[Description("Expand to see the Grid Options")]
	[TypeConverter(typeof(GridConverter))]
	[Browsable(true)]
	public class Grid : VisualChartObject
	{
		/// <summary>
		/// Sets the default bounds and creates all ten axis types in the inactive state. It then
		/// routes property changes from every axis and child object to PropertyChangedHandler.
		/// </summary>
		public Grid()
		{
			Location = new System.Drawing.Point(50, 60);
			Size = new System.Drawing.Size(475, 300);

			// 
			//add axis objects to the map
			// 

			AddAxisToMap(AxisTypes.X);
			// The axis getters read from axisList, so each AddAxisToMap call has to come before
			// the matching property access.
			this.AxisX.IsActive = false;

			AddAxisToMap(AxisTypes.Y);
			this.AxisY.IsActive = false;

			AddAxisToMap(AxisTypes.XPrime);
			this.AxisXPrime.IsActive = false;

			AddAxisToMap(AxisTypes.YPrime);
			this.AxisYPrime.IsActive = false;

			AddAxisToMap(AxisTypes.Radius);
			this.AxisRadial.IsActive = false;

			AddAxisToMap(AxisTypes.Angle);
			this.AxisAngular.IsActive = false;

			AddAxisToMap(AxisTypes.Pie);
			this.AxisPie.IsActive = false;

			AddAxisToMap(AxisTypes.X3D);
			this.Axis3DX.IsActive = false;

			AddAxisToMap(AxisTypes.Y3D);
			this.Axis3DY.IsActive = false;

			AddAxisToMap(AxisTypes.Z3D);
			this.Axis3DZ.IsActive = false;

			//Attach PropertyChangedEvent handler to all axes types in the Axis map
			this.AxisX.PropertyChangedEvent +=  new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			this.AxisXPrime.PropertyChangedEvent +=  new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			this.AxisY.PropertyChangedEvent +=  new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			this.AxisYPrime.PropertyChangedEvent +=  new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			this.AxisRadial.PropertyChangedEvent +=  new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			this.AxisAngular.PropertyChangedEvent +=  new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			this.AxisPie.PropertyChangedEvent +=  new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			this.Axis3DX.PropertyChangedEvent +=  new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			this.Axis3DY.PropertyChangedEvent +=  new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			this.Axis3DZ.PropertyChangedEvent +=  new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

			//Attach PropertyChangedEvent handler to cage
			propCage.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

			//Attach PropertyChangedEvent handler to surface chart
			propSurfaceChart.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

			//Attach PropertyChangedEvent handler to limit lines
			propLimitLines.PropertyChangedEvent +=  new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

			//To access MinMax properties for both X axis and prime, we are passing pointers to the axis
			propErrorBarX = new ErrorBarX((Axis2DLinear)this.AxisX, (Axis2DLinear)this.AxisXPrime);
			propErrorBarX.PropertyChangedEvent +=  new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);

			//To access MinMax properties for both Y axis and prime, we are passing pointers to the axis
			propErrorBarY = new ErrorBarY((Axis2DLinear)this.AxisY, (Axis2DLinear)this.AxisYPrime);
			propErrorBarY.PropertyChangedEvent +=  new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
		}

		/// <summary>
		/// The four margins are insets from the grid edges that GetAxisRectangle uses to place the
		/// plotting area. The setter does not validate; negative or oversized values are handled
		/// only by the size clamp in GetAxisRectangle.
		/// </summary>
		[DescriptionAttribute("Defines the left axis margin."), BrowsableAttribute(true), NotifyParentProperty(true), DefaultValue(40), Category("Grid")]
		public int MarginAxisLeft
		{
			get
			{
				return (propMarginAxisLeft);
			}
			set
			{
				propMarginAxisLeft = value;
				// Any margin change alters the axis rectangle, so a layout recalculation is
				// requested.
				FireRecalcLayoutEvent();
			}
		}
		/// <summary>
		/// Writing this internal field directly skips FireRecalcLayoutEvent, so the layout is not
		/// recalculated.
		/// </summary>
		internal int propMarginAxisLeft = 40;

		[DescriptionAttribute("Defines the right axis margin."), BrowsableAttribute(true), NotifyParentProperty(true), DefaultValue(40), Category("Grid")]
		public int MarginAxisRight
		{
			get
			{
				return (propMarginAxisRight);
			}
			set
			{
				propMarginAxisRight = value;
				FireRecalcLayoutEvent();
			}
		}
		internal int propMarginAxisRight = 40;

		[DescriptionAttribute("Defines the top axis margin."), BrowsableAttribute(true), NotifyParentProperty(true), DefaultValue(40), Category("Grid")]
		public int MarginAxisTop
		{
			get
			{
				return (propMarginAxisTop);
			}
			set
			{
				propMarginAxisTop = value;
				FireRecalcLayoutEvent();
			}
		}
		internal int propMarginAxisTop = 40;

		[DescriptionAttribute("Defines the bottom axis margin."), BrowsableAttribute(true), NotifyParentProperty(true), DefaultValue(40), Category("Grid")]
		public int MarginAxisBottom
		{
			get
			{
				return (propMarginAxisBottom);
			}
			set
			{
				propMarginAxisBottom = value;
				FireRecalcLayoutEvent();
			}
		}
		internal int propMarginAxisBottom = 40;

		
		/// <devdoc>
		///		Expandable AxisX property, shown in property browser.
		///		<seealso cref="AxisX"/>
		/// </devdoc>
		[DescriptionAttribute("Expand to see x axis properties."), ReadOnly(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), BrowsableAttribute(true), Category("Axis"), NotifyParentProperty(true),  PersistenceMode(PersistenceMode.InnerProperty)]
		public AxisX AxisX
		{	
			get
			{
				// Returns whatever axisList holds for the key, cast to the concrete axis type.
				return((AxisX)axisList[AxisTypes.X]);
			}
		}

		/// <devdoc>
		///		Expandable AxisXPrime property, shown in property browser.
		///		<seealso cref="AxisXPrime"/>
		/// </devdoc>
		[DescriptionAttribute("Expand to see x prime axis properties."), BrowsableAttribute(true), NotifyParentProperty(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), ReadOnly(true), Category("Axis"),  PersistenceMode(PersistenceMode.InnerProperty)]
		public AxisXPrime AxisXPrime
		{	
			get
			{
				return((AxisXPrime)axisList[AxisTypes.XPrime]);
			}
		}

		/// <devdoc>
		///		Expandable AxisY property, shown in property browser.
		///		<seealso cref="AxisY"/>
		/// </devdoc>
		[DescriptionAttribute("Expand to see y axis properties."), ReadOnly(true), NotifyParentProperty(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), BrowsableAttribute(true), Category("Axis"),  PersistenceMode(PersistenceMode.InnerProperty)]
		public AxisY AxisY
		{	
			get
			{
				return((AxisY)axisList[AxisTypes.Y]);
			}
		}

		/// <devdoc>
		///		Expandable AxisYPrime property, shown in property browser.
		///		<seealso cref="AxisYPrime"/>
		/// </devdoc>
		[DescriptionAttribute("Expand to see y prime axis properties."), ReadOnly(true), BrowsableAttribute(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), NotifyParentProperty(true), Category("Axis"),  PersistenceMode(PersistenceMode.InnerProperty)]
		public AxisYPrime AxisYPrime
		{	
			get
			{
				return((AxisYPrime)axisList[AxisTypes.YPrime]);
			}
		}

		/// <devdoc>
		///		Expandable AxisRadial property, shown in property browser.
		///		<seealso cref="AxisRadial"/>
		/// </devdoc>
		[DescriptionAttribute("Expand to see radial axis properties."), ReadOnly(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), BrowsableAttribute(true), NotifyParentProperty(true), Category("Axis"),  PersistenceMode(PersistenceMode.InnerProperty)]
		public AxisRadial AxisRadial
		{	
			get
			{
				return((AxisRadial)axisList[AxisTypes.Radius]);
			}
		}

		/// <devdoc>
		///		Expandable AxisAngular property, shown in property browser.
		///		<seealso cref="AxisAngular"/>
		/// </devdoc>
		[DescriptionAttribute("Expand to see angular axis properties."), ReadOnly(true), BrowsableAttribute(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Axis"), NotifyParentProperty(true), PersistenceMode(PersistenceMode.InnerProperty)]
		public AxisAngular AxisAngular
		{	
			get
			{
				return((AxisAngular)axisList[AxisTypes.Angle]);
			}
		}

		/// <devdoc>
		///		Expandable AxisPie property, shown in property browser.
		///		<seealso cref="AxisPie"/>
		/// </devdoc>
		[DescriptionAttribute("Expand to see pie axis properties."), ReadOnly(true), BrowsableAttribute(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Axis"), NotifyParentProperty(true), PersistenceMode(PersistenceMode.InnerProperty)]
		public AxisPie AxisPie
		{	
			get
			{
				return((AxisPie)axisList[AxisTypes.Pie]);
			}
		}

		/// <devdoc>
		///		Expandable Axis3DX property, shown in property browser.
		///		<seealso cref="Axis3DX"/>
		/// </devdoc>
		[DescriptionAttribute("Expand to see 3D x axis properties."), ReadOnly(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), BrowsableAttribute(true), Category("Axis"), NotifyParentProperty(true),  PersistenceMode(PersistenceMode.InnerProperty)]
		public Axis3DX Axis3DX
		{	
			get
			{
				return((Axis3DX)axisList[AxisTypes.X3D]);
			}
		}

		/// <devdoc>
		///		Expandable Axis3DY property, shown in property browser.
		///		<seealso cref="Axis3DY"/>
		/// </devdoc>
		[DescriptionAttribute("Expand to see 3D y axis properties."), ReadOnly(true), BrowsableAttribute(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Axis"), NotifyParentProperty(true),  PersistenceMode(PersistenceMode.InnerProperty)]
		public Axis3DY Axis3DY
		{	
			get
			{
				return((Axis3DY)axisList[AxisTypes.Y3D]);
			}
		}

		/// <devdoc>
		///		Expandable Axis3DZ property, shown in property browser.
		///		<seealso cref="Axis3DZ"/>
		/// </devdoc>
		[DescriptionAttribute("Expand to see 3D z axis properties."), ReadOnly(true), BrowsableAttribute(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Axis"), NotifyParentProperty(true),  PersistenceMode(PersistenceMode.InnerProperty)]
		public Axis3DZ Axis3DZ
		{	
			get
			{
				return((Axis3DZ)axisList[AxisTypes.Z3D]);
			}
		}

		/// <devdoc>
		///		Expandable Cage property, shown in property browser.
		///		<seealso cref="Cage"/>
		/// </devdoc>
		[DescriptionAttribute("Expand to see cage and related 3D properties."), ReadOnly(true), BrowsableAttribute(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category("Cage"), NotifyParentProperty(true),  PersistenceMode(PersistenceMode.InnerProperty)]
		public Cage Cage
		{	
			get
			{
				return(propCage);
			}
		}
		/// <summary>
		/// The constructor subscribes to this instance; assigning a new Cage to the field would
		/// leave the new one unsubscribed.
		/// </summary>
		internal Cage propCage = new Cage();


		/// <devdoc>
		///		Expandable SurfaceChart property, shown in property browser.
		///		<seealso cref="SurfaceChart"/>
		/// </devdoc>
		[DescriptionAttribute("Expand to see properties specific to 3D surface charts."), ReadOnly(true), BrowsableAttribute(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content),  PersistenceMode(PersistenceMode.InnerProperty), Category("SurfaceChart"), NotifyParentProperty(true)]
		public SurfaceChart SurfaceChart
		{	
			get
			{
				return(propSurfaceChart);
			}
		}
		/// <summary>
		/// The constructor subscribes to this instance, so replacing it would lose change
		/// notifications.
		/// </summary>
		internal SurfaceChart propSurfaceChart = new SurfaceChart();

		/// <devdoc>
		///		Expandable LimitLines property, shown in property browser.
		///		<seealso cref="LimitLines"/>
		/// </devdoc>
		[DescriptionAttribute("Expand to see limit line properties."), BrowsableAttribute(true), ReadOnly(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content),  PersistenceMode(PersistenceMode.InnerProperty), Category("LimitLines"), NotifyParentProperty(true)]
		public LimitLine LimitLines
		{	
			get
			{
				return(propLimitLines);
			}
		}
		/// <summary>
		/// The same subscription rule applies here: the handler is attached only to the object
		/// created at this line.
		/// </summary>
		internal LimitLine propLimitLines = new LimitLine();

		/// <summary>
		/// Stays null until the constructor has built the axes and assigned it.
		/// </summary>
		internal ErrorBarX propErrorBarX;

		/// <devdoc>
		///		Expandable ErrorBarX property, shown in property browser.
		///		<seealso cref="ErrorBarX"/>
		/// </devdoc>
		[DescriptionAttribute("Expand to see x error bar properties."), ReadOnly(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content),  PersistenceMode(PersistenceMode.InnerProperty), Category("ErrorBar"), NotifyParentProperty(true), BrowsableAttribute(true)]
		public ErrorBarX ErrorBarX
		{	
			get
			{
				return(propErrorBarX);
			}
		}

		/// <summary>
		/// Stays null until the constructor has built the axes and assigned it.
		/// </summary>
		internal ErrorBarY propErrorBarY;

		/// <devdoc>
		///		Expandable ErrorBarY property, shown in property browser.
		///		<seealso cref="ErrorBarY"/>
		/// </devdoc>
		[DescriptionAttribute("Expand to see y error bar properties."), ReadOnly(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content),  PersistenceMode(PersistenceMode.InnerProperty), Category("ErrorBar"), NotifyParentProperty(true), BrowsableAttribute(true)]
		public ErrorBarY ErrorBarY
		{	
			get
			{
				return(propErrorBarY);
			}
		}

		/// <summary>
		/// Indicates the text to display in the popup tooltip.
		/// </summary>
		[Category("Data")]
		[Browsable(true)]
		[Description("Indicates the text to display in the popup tooltip.")]
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
		[NotifyParentProperty(true), DefaultValue("Grid")]
		public string TooltipText
		{
			get
			{
				return propTooltipText;
			}
			set
			{
				propTooltipText = value;
			}
		}
		/// <summary>
		/// This text is the tooltip that WriteImageMapInfo and WriteImageMapString emit for the
		/// whole-grid area.
		/// </summary>
		internal string propTooltipText = "Grid";
	 
		/// <summary>
		/// Holds every axis this grid knows about, keyed by AxisTypes. The axes live in the
		/// Hashtable returned by GetAxisMap.
		/// </summary>
		private AxisList axisList = new AxisList();
		/// <summary>
		/// GenerateGridDrawingObjects empties and refills this list and the two below. Paint draws
		/// them in the order clip, trend, axis, so objects in later lists appear on top.
		/// </summary>
		internal ArrayList visualGridObjListClip = new ArrayList();
		internal ArrayList visualAxisList = new ArrayList();
		internal ArrayList visualGridObjListTrend = new ArrayList();

		//startDataPoint
		//Specify the start data point for the data point range to display.
		[DefaultValue(-1), BrowsableAttribute(true), NotifyParentProperty(true), DescriptionAttribute("Specify the start data point for the data point range to display."), Category("Grid")]
		public int StartDataPoint
		{
			get
			{
				return(startDataPoint);
			}
			set
			{
				// The range value is stored as given and passed unchanged to axis reconciliation,
				// trend, error-value and chart-type generation. A layout recalculation follows.
				startDataPoint = value;
				FireRecalcLayoutEvent();
			}
		}
		/// <summary>
		/// Defaults to -1, the same default used for endDataPoint.
		/// </summary>
		private int startDataPoint = -1;


		//endDataPoint
		//Specify the end data point for the data point range to display.
		[DefaultValue(-1), BrowsableAttribute(true), NotifyParentProperty(true), DescriptionAttribute("Specify the end data point for the data point range to display."), Category("Grid")]
		public int EndDataPoint
		{
			get
			{
				return(endDataPoint);
			}
			set
			{
				endDataPoint = value;
				FireRecalcLayoutEvent();
			}
		}
		private int endDataPoint = -1;

		/// <summary>
		/// Cleared by IsPointInObject(Point) and read by WantsMouseEvent and
		/// PaintSelectionGraphics.
		/// </summary>
		internal bool internalObjectSelected = false;

		/// <summary>
		/// This single slot holds the saved transform, so PrepareCoordinateSystem and
		/// ResetCoordinateSystem must be called in pairs and not nested.
		/// </summary>
		private Matrix matrixSaved;

		/// <summary>
		/// Saves the current transform, then shifts the origin to the grid's Location so grid
		/// objects can draw in grid-relative units. For example, with Location (50,60), an object
		/// point at (10,10) lands at chart point (60,70).
		/// </summary>
		private void PrepareCoordinateSystem(Graphics g)
		{
			try
			{
				matrixSaved = g.Transform;
				g.TranslateTransform(this.Location.X, (float)this.Location.Y);
			}
			catch(Exception){}
		}

		private void ResetCoordinateSystem(Graphics g)
		{
			try
			{
				g.Transform = matrixSaved;
			}
			catch(Exception){}
		}

		/// <summary>
		/// Base painting runs first. The grid then clips to its own bounds, translates the origin,
		/// and draws the clip, trend and axis lists in that order. Finally it restores the
		/// transform and the earlier clip region.
		/// </summary>
		public override void Paint(PaintEventArgs e)
		{
			try
			{
				Graphics g = e.Graphics;
				base.Paint(e);

				if(IsVisible)
				{

					//Set clipping region to within grid bounds
					Region clip = g.Clip;
					// The clip is set before the translation, so Rectangle is read in chart
					// coordinates. Intersect keeps any outer clip already in effect.
					g.SetClip(Rectangle, CombineMode.Intersect);
                               
					//Prepare coordinate system for grid relative coords
					PrepareCoordinateSystem(g);

					//Paint first set of grid objects
					foreach (VisualGridObject o in visualGridObjListClip)
					{
						o.Paint(e);
					}

					//Paint trend objects
					foreach(VisualGridObject o in visualGridObjListTrend)
					{
						o.Paint(e);
					}

					//Paint remaining grid objects
					foreach (VisualGridObject o in visualAxisList)
					{
						o.Paint(e);
					}

					//Restore the transform back to original state
					ResetCoordinateSystem(g);

					//Restore the clipping region to before drawing the grid objects
					g.SetClip(clip, CombineMode.Replace);
				}
			}
			catch(Exception){}
		}


		/// <summary>
		/// Only clears the flags; the axes and their settings stay in the map.
		/// </summary>
		internal void DeactivateAllAxis()
		{
			foreach(AxisBase axis in axisList.GetAxisMap().Values)
			{
				axis.IsActive = false;
			}
		}


		/// <summary>
		/// Creates any missing axis, then marks it active. A type with no case in AddAxisToMap is
		/// never added, so the Hashtable lookup yields null and the null check skips it.
		/// </summary>
		internal void ActivateRequiredAxis(ArrayList axisTypeList)
		{
			AxisBase axis;
			foreach(AxisTypes axisType in axisTypeList)
			{
				if(!axisList.GetAxisMap().Contains(axisType))
				{
					AddAxisToMap(axisType);
				}

				axis = (AxisBase)axisList.GetAxisMap()[axisType];
				if(axis != null)
				{
					axis.IsActive = true;
				}
			}
		}

		/// <summary>
		/// This is the single-type form of ActivateRequiredAxis, with the same creation and null
		/// handling.
		/// </summary>
		internal void ActivateAxis(AxisTypes axisType)
		{
			if(!axisList.GetAxisMap().Contains(axisType))
			{
				AddAxisToMap(axisType);
			}

			AxisBase axis = (AxisBase)axisList.GetAxisMap()[axisType];
			if(axis != null)
			{
				axis.IsActive = true;
			}

		}

		/// <summary>
		/// Never creates an axis. For a type that is not in the map, the Hashtable lookup returns
		/// null and nothing happens.
		/// </summary>
		internal void DectivateAxis(AxisTypes axisType)
		{
            AxisBase axis = (AxisBase)axisList.GetAxisMap()[axisType];
			if(axis != null)
			{
				axis.IsActive = false;
			}
		}

		/// <summary>
		/// Adds an axis only when its key is absent, so repeated calls keep the existing instance
		/// with its settings and event subscriptions. Axes created here after construction are not
		/// subscribed to PropertyChangedHandler. An unlisted type leaves axis null and adds
		/// nothing.
		/// </summary>
		internal void AddAxisToMap(AxisTypes axisType)
		{
			if(!axisList.GetAxisMap().Contains(axisType))
			{
				AxisBase axis = null;

				switch(axisType)
				{
					case AxisTypes.X:
						axis = new AxisX();
						break;
					case AxisTypes.Y:
						axis = new AxisY();
						break;
					case AxisTypes.XPrime:
						axis = new AxisXPrime();
						break;
					case AxisTypes.YPrime:
						axis = new AxisYPrime();
						break;
					case AxisTypes.Radius:
						axis = new AxisRadial();
						break;
					case AxisTypes.Angle:
						axis = new AxisAngular();
						break;
					case AxisTypes.Pie:
						axis = new AxisPie();
						break;
					case AxisTypes.X3D:
						axis = new Axis3DX();
						break;
					case AxisTypes.Y3D:
						axis = new Axis3DY();
						break;
					case AxisTypes.Z3D:
						axis = new Axis3DZ();
						break;
				}

				if(axis != null)
				{
					axisList.GetAxisMap().Add(axisType, axis);
				}
			}
		}


		/// <summary>
		/// Computes the axis rectangle once and lets every active axis map itself onto it. An
		/// exception from one axis is swallowed and also ends the loop for the axes after it.
		/// </summary>
		internal void PrepareActiveAxisCoordinateSystem()
		{
			try
			{
				//Get the grid-relative rectangle we can use for all the axes
				Rectangle axisRect = GetAxisRectangle();

				//Allow each active axis to calculate their values in relation to the grid
				foreach(AxisBase axis in axisList.GetAxisMap().Values)
				{
					if(axis.IsActive)
					{
						axis.PrepareAxisCoordinateSystem(axisRect);
					}
				}
			}
			catch(Exception){}
		}

		/// <summary>
		/// Lets each active axis fit itself to the series data within the start and end point
		/// range. Exceptions are swallowed the same way as in PrepareActiveAxisCoordinateSystem.
		/// </summary>
		internal void ReconcileActiveAxisToData(SeriesDrawingCollection seriesDrawingList, ChartTypeBase chartTypeHelper)
		{
			//Allow each active axis to reconcile themselves with the data
			try
			{
				foreach(AxisBase axis in axisList.GetAxisMap().Values)
				{
					if(axis.IsActive)
					{
						axis.ReconcileAxisToData(seriesDrawingList, chartTypeHelper, startDataPoint, endDataPoint);
					}
				}
			}
			catch(Exception){}
		}

		/// <summary>
		/// Rebuilds all drawing objects in a fixed order. First it prepares the error values, then
		/// it empties the three lists. Trend objects for reconciled series go next, then the chart
		/// type helper's objects, then the active axes' parts, and finally the limit lines, which
		/// go into both the trend and clip lists.
		/// </summary>
		internal void GenerateGridDrawingObjects(SeriesDrawingCollection seriesDrawingList, ChartTypeBase chartTypeHelper)
		{
			//Clear the last set of drawing objects
			PrepareErrorValues(seriesDrawingList, chartTypeHelper);
			visualGridObjListClip.RemoveRange(0, visualGridObjListClip.Count);
			visualGridObjListTrend.RemoveRange(0, visualGridObjListTrend.Count);
			visualAxisList.RemoveRange(0, visualAxisList.Count);

			foreach(SeriesDrawing series in seriesDrawingList)
			{
				if(series.IsReconciled == true )
				{
					// Trend calculations are checked against the current range and the X axis mode
					// before trend objects are generated from the X and Y axes.
					series.VerifyTrendObjCalulations(startDataPoint, endDataPoint, this.AxisX.AxisMode);
					series.GenerateTrendDrawingObjects(visualGridObjListTrend, (AxisX)axisList[AxisTypes.X], (AxisY) axisList[AxisTypes.Y]); 
				}
			}

			//Allow the chart type helper pass1 to go ahead and generate grid drawning objects for each grid
			chartTypeHelper.GenerateGridDrawingObjects(this, seriesDrawingList, axisList.GetAxisMap(), visualGridObjListClip, startDataPoint, endDataPoint);
			
			//Tell each active axis to add their components to visualGridObjectCollection
			foreach(AxisBase axis in axisList.GetAxisMap().Values)
			{
				if(axis.IsActive)
				{
					// Each axis can add objects to both lists and receives the whole map, so it
					// can consult other axes.
					axis.GenerateDrawingObjects(visualGridObjListClip, visualAxisList, axisList.GetAxisMap());
				}
			}

			// Generate Drawing objects for limit lines, need all drawing objects ready, need in this function for x3d Z axis
			LimitLines.GenerateDrawingObjects(visualGridObjListTrend, visualGridObjListClip, (AxisX)axisList[AxisTypes.X], (AxisY)axisList[AxisTypes.Y]);

		}

		/// <summary>
		/// Clears every series' error values first, so values from an earlier pass never survive.
		/// It then computes new ones only for the Standard and StandardDeviation bar types, and
		/// only when that bar is enabled. Any other type leaves the values cleared.
		/// </summary>
		internal void PrepareErrorValues(SeriesDrawingCollection seriesDrawingList, ChartTypeBase chartTypeHelper)
		{
			foreach(SeriesDrawing series in seriesDrawingList)
			{
				series.ClearAllErrorValues();
			}

			bool standardErrorX = false;
			bool standardDeviationX = false;
			bool standardErrorY = false;
			bool standardDeviationY = false;

			if(ErrorBarX.IsEnabled())
			{
				if(ErrorBarType.Standard == ErrorBarX.ErrorBarType)
				{		
					standardErrorX = true;
				}
				else if(ErrorBarType.StandardDeviation == ErrorBarX.ErrorBarType)
				{		
					standardDeviationX = true;
				}
			}

			if(ErrorBarY.IsEnabled())
			{
				if(ErrorBarType.Standard == ErrorBarY.ErrorBarType)
				{		
					standardErrorY = true;
				}
				else if(ErrorBarType.StandardDeviation == ErrorBarY.ErrorBarType)
				{		
					standardDeviationY = true;
				}
			}

			// Standard error for X runs first, then for Y. Standard deviation runs for Y and then
			// for X. With both bars enabled, each series is processed once per enabled component.
			if(standardErrorX)
			{		
				// Need to run on all series
				foreach(SeriesDrawing series in seriesDrawingList)
				{
						series.GenerateStandardError(SeriesComponent.X, chartTypeHelper, startDataPoint, endDataPoint);
				}
			}

			if(standardErrorY)
			{		
				// Need to run on all series
				foreach(SeriesDrawing series in seriesDrawingList)
				{
						series.GenerateStandardError(SeriesComponent.Y, chartTypeHelper, startDataPoint, endDataPoint);
				}
			}
			
			if(standardDeviationY)
			{		
				// Need to run on all series
				foreach(SeriesDrawing series in seriesDrawingList)
				{
					series.GenerateStandardDeviationError(SeriesComponent.Y, chartTypeHelper, startDataPoint, endDataPoint);
				}
			}

			if(standardDeviationX)
			{		
				// Need to run on all series
				foreach(SeriesDrawing series in seriesDrawingList)
				{
						series.GenerateStandardDeviationError(SeriesComponent.X, chartTypeHelper, startDataPoint, endDataPoint);				
				}
			}
		}

		/// <summary>
		/// Insets the grid size by the margins and clamps each side to at least 2. With the default
		/// 475x300 size and 40 margins, the result is (40,40) with size 395x220. A grid 70 wide
		/// would give 70-40-40 = -10, which is clamped to 2.
		/// </summary>
		internal Rectangle GetAxisRectangle()
		{
			Point gridPt = new Point(propMarginAxisLeft, propMarginAxisTop);
			Size gridSize = new Size(Math.Max(2, this.Size.Width - propMarginAxisLeft - propMarginAxisRight), Math.Max(2, this.Size.Height - propMarginAxisBottom - propMarginAxisTop));
			Rectangle tRect = new Rectangle(gridPt, gridSize);

			return (tRect);
		}

		/// <summary>
		/// Returns the required axis object based on the AxisType enum
		/// </summary>
		/// <param name="axisType"></param>
		/// <returns></returns>
		internal AxisBase GetAxis(AxisTypes axisType)
		{
			// An axis created by this lookup is forced inactive. An axis already in the map keeps
			// whatever active state it had.
			bool createdAxis = false;

			//In the event that the axis is missing from the map, create it as a deactivated axis
			if(!axisList.GetAxisMap().Contains(axisType))
			{
				AddAxisToMap(axisType);
				createdAxis = true;
			}
			
			AxisBase tAxis = (AxisBase)axisList.GetAxisMap()[axisType];

			if(tAxis != null)
			{
				if (createdAxis)
				{
					/*If the axis doesn't previously exist in the map, 
					 *it was missing so we should assume that we don't want 
					 *to activate it
					 */
					tAxis.IsActive = false;
				}
			}

			return(tAxis);
		}

		/// <summary>
		/// Returns the live Hashtable, so changes a caller makes affect this grid's axes directly.
		/// </summary>
		internal Hashtable GetAxisMap()
		{
			return (axisList.GetAxisMap());
		}

		override protected void PostHandleSizeChanged()
		{
			// A size change moves the axis rectangle, so the layout is recalculated.
			FireRecalcLayoutEvent();
		}

		public override bool IsPointInObject(Point p)
		{
			// Each plain hit test first clears the internal-selection flag before deferring to the
			// base bounds check.
			internalObjectSelected = false;
			bool result = base.IsPointInObject(p);
			return (result);
		}

		/// <summary>
		/// Searches the clip list from last to first, then the axis list the same way. Objects
		/// painted later are tested first, and the search stops at the first hit. The point is
		/// passed on unchanged, unlike the overloads below, which convert it with
		/// ChartToGridCoords.
		/// </summary>
		internal bool IsPointInInternalObject(Point p)
		{
			bool result = false;

			for(int index = visualGridObjListClip.Count - 1; index >= 0; index--)
			{
				VisualGridObject tObj = (VisualGridObject)visualGridObjListClip[index];
				if(tObj.IsPointInObject(p))
				{
					result = true;
					break;
				}
			}

			if(!result)
			{
				for(int index = visualAxisList.Count - 1; index >= 0; index--)
				{
					VisualGridObject axis = (VisualGridObject)visualAxisList[index];
					if(axis.IsPointInObject(p))
					{
						result = true;
						break;
					}
				}
			}

			return (result);
		}

		/// <summary>
		/// Returns true whenever the point lies inside the grid bounds, whether or not an inner
		/// object is hit. Inner objects only decide what goes into chartArgs.
		/// </summary>
		public override bool IsPointInObject(Point p, ChartMouseEventArgs chartArgs)
		{
			bool result = false;

			if(base.IsPointInObject(p))
			{
				result = true;

				bool objectFound = false;
				Point foundPoint = new Point(1, 1);
				ChartMouseEventArgs args = new ChartMouseEventArgs(); 

				//Prepare a Point that is grid coordinate-relative
				Point gridCoordPoint = ChartToGridCoords(p);
		
				//Store the grid-relative point in the event args
				chartArgs.GridPoint = gridCoordPoint;

				//See if we are repainting axis
				foreach(VisualGridObject o in visualAxisList)
				{
					// Every axis object is tested, with no early exit. Because chartArgs is
					// shared, a later match can overwrite what an earlier one wrote.
					if(o.IsPointInObject(gridCoordPoint, chartArgs))
					{
						objectFound = true;
						args = chartArgs;
						foundPoint = p;
					}
				}

				if(objectFound)
				{
					chartArgs = args;
					p = foundPoint;
				}

				if(!objectFound)
				{
					foreach(VisualGridObject o in visualGridObjListClip)
					{
						// Only the first 3D object in the clip list is tested, and the loop ends
						// either way. Objects that are not 3D are passed over without a test.
						if(o is VisualGridObject3D)
						{
							//This component is dependent on position
							//If it doesn't contain a hit, stop searching 
							//the child components of this object
							if(!o.IsPointInObject(gridCoordPoint, chartArgs))
							{
								break;
							}
							else 
							{
								objectFound = true;
								break;
							}
						}
					}
				}

				if(!objectFound)
				{
					// With no inner hit, the grid reports itself as the sender. A null series
					// means X, Y, radial, angular and pie values are filled in, and the prime axes
					// are skipped.
					chartArgs.Sender = this;
					chartArgs.SenderType = this.GetType();
					GetAxisValues(gridCoordPoint, chartArgs.AxisValues, null);
				}
			}

			return (result);
		}

		/// <summary>
		/// Unlike the chart-mouse overload, this returns whether a clip-list object was hit, not
		/// whether the point is inside the grid. Every clip object is tested, so all hits write
		/// into markerArgs in list order.
		/// </summary>
		public override bool IsPointInObject(Point p, MarkerMouseEventArgs markerArgs)
		{
			bool result = base.IsPointInObject(p);

			bool objectFound = false;
			
			//Prepare a Point that is grid coordinate-relative
			Point gridCoordPoint = ChartToGridCoords(p);

			MarkerMouseEventArgs args = new MarkerMouseEventArgs(); 
			Point foundPoint = new Point(1, 1);
	
			if(result)
			{
				foreach(VisualGridObject o in this.visualGridObjListClip)
				{
					if(o.IsPointInObject(gridCoordPoint, markerArgs))
					{
						objectFound = true;
						args = markerArgs;
						foundPoint = gridCoordPoint;
					}
				}

				if(objectFound)
				{
					markerArgs = args;
					p = foundPoint;
				}
			}
			
			return (objectFound);
		}

		/// <summary>
		/// Converts a grid-relative point into axis values for each active axis. Without a series,
		/// the primary X and Y axes are used and the prime axes are skipped. With a series, each X
		/// or Y axis, prime or not, is used only if the series belongs to it. The 3D axes have no
		/// case and contribute nothing.
		/// </summary>
		internal void GetAxisValues(Point pt, EventAxisValues axisValues, SeriesDrawing seriesDrawing)
		{
			//Get the active axis for the selected point
			foreach(AxisBase axis in axisList.GetAxisMap().Values)
			{
				//Determine what axis should get the mouse event args
				if(axis.IsActive)
				{
					switch(axis.GetAxisType())
					{
						case AxisTypes.X:
							// The continue skips to the next axis. X and X-prime both write
							// XValue, so if both qualify, the Hashtable enumeration order decides
							// which value remains.
							if(seriesDrawing != null && !axis.DoesSeriesBelongToAxis(seriesDrawing))
								continue;
							axisValues.XValue = axis.TransformToValue(pt);
							break;
						case AxisTypes.XPrime:
							if(seriesDrawing == null || !axis.DoesSeriesBelongToAxis(seriesDrawing))
								continue;
							axisValues.XValue = axis.TransformToValue(pt);
							break;
						case AxisTypes.Y:
							if(seriesDrawing != null && !axis.DoesSeriesBelongToAxis(seriesDrawing))
								continue;
							axisValues.YValue = axis.TransformToValue(pt);
							break;
						case AxisTypes.YPrime:
							if(seriesDrawing == null || !axis.DoesSeriesBelongToAxis(seriesDrawing))
								continue;
							axisValues.YValue = axis.TransformToValue(pt);
							break;
						case AxisTypes.Radius:
							axisValues.RadValue = axis.TransformToValue(pt);
							break;
						case AxisTypes.Angle:
							axisValues.AngValue = axis.TransformToValue(pt);
							break;
						case AxisTypes.Pie:
							// Pie values are written into YValue, so an active pie axis can
							// overwrite a Y value set earlier in the loop.
							axisValues.YValue = axis.TransformToValue(pt);
							break;
					}
				}
			}
		}

		public override bool WantsMouseEvent(MouseEventArgs e, Point p)
		{
			// The result depends only on the flag; the event and point are not examined.
			if(internalObjectSelected)
			{
				return(true);
			}

			return(false);
		}

		public override void PaintSelectionGraphics(PaintEventArgs e)
		{
			// While an inner object counts as selected, the grid's own selection outline is not
			// drawn.
			if(internalObjectSelected)
				return;

			base.PaintSelectionGraphics(e);
		}

		/// <summary>
		/// Subtracts the grid Location. With Location (50,60), chart point (100,100) becomes grid
		/// point (50,40). GridToChartCoords is the exact inverse.
		/// </summary>
		internal Point ChartToGridCoords(Point chartPt)
		{
			Point gridPt = new Point();
			gridPt.X = chartPt.X - this.Location.X;
			gridPt.Y = chartPt.Y - this.Location.Y;
			return (gridPt);
		}

		/// <summary>
		/// The PointF form does the same subtraction but keeps fractional positions.
		/// </summary>
		internal PointF ChartToGridCoords(PointF chartPt)
		{
			PointF gridPt = new PointF();
			gridPt.X = chartPt.X - this.Location.X;
			gridPt.Y = chartPt.Y - this.Location.Y;
			return (gridPt);
		}

		internal Point GridToChartCoords(Point gridPt)
		{
			Point chartPt = new Point();
			chartPt.X = gridPt.X + this.Location.X;
			chartPt.Y = gridPt.Y + this.Location.Y;
			return (chartPt);
		}

		internal PointF GridToChartCoords(PointF gridPt)
		{
			PointF chartPt = new PointF();
			chartPt.X = gridPt.X + this.Location.X;
			chartPt.Y = gridPt.Y + this.Location.Y;
			return (chartPt);
		}

		/// <summary>
		/// Writes elements in a fixed order that SerializeFromElement reads back one by one, so the
		/// two lists must change together. All ten axes are written whether or not they are active.
		/// An exception ends the writing silently, leaving partial output.
		/// </summary>
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			try
			{
				base.SerializeToElement(writer, flags);
				
				writer.WriteElementString("startDataPoint", StartDataPoint.ToString());
				writer.WriteElementString("endDataPoint", EndDataPoint.ToString());
				writer.WriteElementString("marginAxisLeft", MarginAxisLeft.ToString());
				writer.WriteElementString("marginAxisRight", MarginAxisRight.ToString());
				writer.WriteElementString("marginAxisTop", MarginAxisTop.ToString());
				writer.WriteElementString("marginAxisBottom", MarginAxisBottom.ToString());
				
				// Error Bars
				ErrorBarX.SerializeToTemplate(writer, flags, "errorBarX");
				ErrorBarY.SerializeToTemplate(writer, flags, "errorBarY");

				LimitLines.SerializeToTemplate(writer, flags, "limitLines");

				//Axis Types
				AxisX.SerializeToTemplate(writer, flags, "axisX");
				AxisXPrime.SerializeToTemplate(writer, flags, "axisXPrime");
				AxisY.SerializeToTemplate(writer, flags, "axisY");
				AxisYPrime.SerializeToTemplate(writer, flags, "axisYPrime");
				AxisRadial.SerializeToTemplate(writer, flags, "axisRadial");
				AxisAngular.SerializeToTemplate(writer, flags, "axisAngular");
				AxisPie.SerializeToTemplate(writer, flags, "axisPie");
				Axis3DX.SerializeToTemplate(writer, flags, "axis3DX");
				Axis3DY.SerializeToTemplate(writer, flags, "axis3DY");
				Axis3DZ.SerializeToTemplate(writer, flags, "axis3DZ");

				Cage.SerializeToTemplate(writer, flags, "cage");
				SurfaceChart.SerializeToTemplate(writer, flags, "surfaceChart");
			}
			catch(Exception){}
		}

		/// <summary>
		/// ReadElementString expects each named element next in sequence, so the order has to match
		/// SerializeToElement. Values go through the property setters, so each margin and range
		/// value triggers a layout recalculation as it is read.
		/// </summary>
		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			try
			{
				base.SerializeFromElement(reader, flags);

				StartDataPoint = Convert.ToInt32(reader.ReadElementString("startDataPoint"));
				EndDataPoint = Convert.ToInt32(reader.ReadElementString("endDataPoint"));
				MarginAxisLeft = Convert.ToInt32(reader.ReadElementString("marginAxisLeft"));
				MarginAxisRight = Convert.ToInt32(reader.ReadElementString("marginAxisRight"));
				MarginAxisTop = Convert.ToInt32(reader.ReadElementString("marginAxisTop"));
				MarginAxisBottom = Convert.ToInt32(reader.ReadElementString("marginAxisBottom"));
				
				// Error Bars
				ErrorBarX.SerializeFromTemplate(reader, flags, "errorBarX");
				ErrorBarY.SerializeFromTemplate(reader, flags, "errorBarY");

				LimitLines.SerializeFromTemplate(reader, flags, "limitLines");

				//Axis Types
				AxisX.SerializeFromTemplate(reader, flags, "axisX");
				AxisXPrime.SerializeFromTemplate(reader, flags, "axisXPrime");
				AxisY.SerializeFromTemplate(reader, flags, "axisY");
				AxisYPrime.SerializeFromTemplate(reader, flags, "axisYPrime");
				AxisRadial.SerializeFromTemplate(reader, flags, "axisRadial");
				AxisAngular.SerializeFromTemplate(reader, flags, "axisAngular");
				AxisPie.SerializeFromTemplate(reader, flags, "axisPie");
				Axis3DX.SerializeFromTemplate(reader, flags, "axis3DX");
				Axis3DY.SerializeFromTemplate(reader, flags, "axis3DY");
				Axis3DZ.SerializeFromTemplate(reader, flags, "axis3DZ");

				Cage.SerializeFromTemplate(reader, flags, "cage");
				SurfaceChart.SerializeFromTemplate(reader, flags, "surfaceChart");
			}
			catch(Exception){}
		}
	
		/// <summary>
		/// Writes the clip objects from last to first, then the whole-grid rectangle last. In an
		/// HTML image map the first matching area wins, so topmost inner objects take precedence
		/// over the grid area.
		/// </summary>
		public override void WriteImageMapInfo(HtmlTextWriter output)
		{
			for(int index = visualGridObjListClip.Count - 1; index >= 0; index--)
			{
				VisualGridObject o = (VisualGridObject)visualGridObjListClip[index];
				o.WriteImageMapInfo(output);
			}
			
			this.WriteImageMapRect(output, this.Rectangle, this.ImageMapUrl, this.TooltipText, this.ImageMapExtraString);
		}
				
		/// <summary>
		/// Builds the same image map as WriteImageMapInfo, in the same order, as a string made by
		/// repeated concatenation.
		/// </summary>
		public override string WriteImageMapString()
		{
			string mapString = "";

			for(int index = visualGridObjListClip.Count - 1; index >= 0; index--)
			{
				VisualGridObject o = (VisualGridObject)visualGridObjListClip[index];
				mapString += o.WriteImageMapString();
			}

			mapString += this.WriteImageMapRectString(this.Rectangle, this.ImageMapUrl, this.TooltipText, this.ImageMapExtraString);

			return(mapString);
		}
	}
}
