using System;
using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for GalriRexChart.
	/// </summary>
	[DefaultProperty("Chart")]
	[Designer(typeof(SolvoTro.IxsaVex.Charting.WinChartDesigner))]
	[System.ComponentModel.Design.Serialization.DesignerSerializer(typeof(SolvoTro.IxsaVex.Charting.WinChartSerializer), typeof(System.ComponentModel.Design.Serialization.CodeDomSerializer))]
	[LicenseProvider(typeof(SolvoTro.IxsaVex.Charting.LANROREXLicenseProvider))]
	public class GalriRexChart : System.Windows.Forms.UserControl
	{
		#region public properties that are hidden by base class
		[System.ComponentModel.BrowsableAttribute(false),
		System.ComponentModel.CategoryAttribute("Appearance")]
		public override Color BackColor
		{
			get
			{
				return Color.Transparent;
			}
			set
			{
				base.BackColor = Color.Transparent;
			}

		}

		[System.ComponentModel.BrowsableAttribute(false),
		System.ComponentModel.CategoryAttribute("Appearance"),
		System.ComponentModel.ReadOnly(true)]
		public override Image BackgroundImage
		{
			get
			{
				return null;
			}
		}

		[System.ComponentModel.BrowsableAttribute(false)]
		public override Color ForeColor
		{
			get
			{
				return Color.White;
			}
		}

		[System.ComponentModel.BrowsableAttribute(false)]
		public override Font Font
		{
			get
			{
				return base.Font;
			}
		}

		[System.ComponentModel.BrowsableAttribute(false)]
		public override Cursor Cursor
		{
			get
			{
				return base.Cursor;
			}
		}

		[System.ComponentModel.BrowsableAttribute(false)]
		public override RightToLeft RightToLeft
		{
			get
			{
				return base.RightToLeft;
			}
		}

		[System.ComponentModel.BrowsableAttribute(false)]
		public override bool AllowDrop
		{
			get
			{
				return base.AllowDrop;
			}
		}

		[System.ComponentModel.BrowsableAttribute(false)]
		public ImeMode ImeMode
		{
			get
			{
				return base.ImeMode;
			}
		}

		[System.ComponentModel.BrowsableAttribute(false)]
		public ControlBindingsCollection DataBindings
		{
			get
			{
				return base.DataBindings;
			}
		}

		[System.ComponentModel.BrowsableAttribute(false)]
		public Control Tag
		{
			get
			{
				return null;
			}
		}

		#endregion


		#region public properties 
		[System.ComponentModel.BrowsableAttribute(false),
		System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public bool InDesignTime
		{
			set
			{
				inDesignTime = value;
				//dereference on NULL
				if(theChart != null)
					Chart.AutoInvalidate = inDesignTime;
			}
			get
			{
				return inDesignTime;
			}
		}

		[System.ComponentModel.BrowsableAttribute(true),
		System.ComponentModel.Category("Chart"),
		System.ComponentModel.ReadOnly(true),
		Editor(typeof(PropDialogEditor), typeof(System.Drawing.Design.UITypeEditor)),
		Description("Expand to see all of the Graphic Server Chart options"),
		System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
		public Chart Chart
		{
			get
			{
				return theChart;
			}
		}

		[System.ComponentModel.Category("Chart"),
		System.ComponentModel.DefaultValue(true),
		System.ComponentModel.Description("Set to false to turn off auto resizing of internal chart objects."),
		System.ComponentModel.BrowsableAttribute(true)]
		public bool AutoSizeChartObjects
		{
			get
			{
				return propAutoSizeChartObjects;
			}
			set
			{
				propAutoSizeChartObjects = value;
			}
		}

		[System.ComponentModel.Category("Behavior"),
		System.ComponentModel.Description("Set to own Context Menu and enable using Chart.RunTimeProperties.ContextMenuItems"),
		System.ComponentModel.BrowsableAttribute(true)]
		public ContextMenu AlternateContextMenu
		{
			get
			{
				return propAltContextMenu;
			}
			set
			{
				propAltContextMenu = value;
			}
		}
		#endregion
		#region implementation

		protected override System.Drawing.Size DefaultSize
		{
			get
			{
				return new Size(600, 400);
			}
		}

		internal bool propAutoSizeChartObjects = true;
		internal ContextMenu propAltContextMenu = null;
		private LANROREXLicense license = null;
		private System.ComponentModel.Container components = null;
		private Chart theChart = null;
		private bool inDesignTime = false;
		private MenuItem menuItemPropertyWindow = null;
		private MenuItem menuItemPropertyPages = null;
		internal bool UsingParentContextMenuOnInit = false;
		internal bool UsingBaseContextMenuOnInit = false;

		public GalriRexChart()
		{
			theChart = new Chart();

			InitializeComponent();

			this.SetStyle(ControlStyles.ResizeRedraw, true);
			this.SetStyle(ControlStyles.UserPaint, true);
			this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			this.SetStyle(ControlStyles.SupportsTransparentBackColor, true);
			this.SetStyle(ControlStyles.DoubleBuffer, true);


			// If validation throws, the chart is nulled and the constructor stops here, so no menu
			// items, context menu hook or chart events are set up; every handler below checks
			// theChart for null, and OnPaint then draws the unlicensed warning.
			try
			{
				//check our license
				license = (LANROREXLicense) System.ComponentModel.LicenseManager.Validate(typeof(GalriRexChart), this);
			}
			catch(System.ComponentModel.LicenseException)
			{
				// From here on a null theChart marks an unlicensed instance, not a missing chart.
				theChart = null;
				return;
			}
			#region Need this for custom property dialog in the designer, not really a context menu at this point.
			menuItemPropertyWindow = new MenuItem("Chart Property Window...", new EventHandler(HandleChartProperties));
			menuItemPropertyPages  = new MenuItem("Chart Property Pages...", new EventHandler(HandleChartPropertySheet));
			#endregion



			//Add the context menu 
			if(null == this.ContextMenu)
				this.ContextMenu = new ContextMenu();
			try
			{
				//pop-up the property page or dialog (see RunTimeProperties.ContextMenuItems)
				//also add new context menus if required
				this.ContextMenu.Popup+=new System.EventHandler(HandleContextMenu);
			}
			catch(Exception ex)
			{
				MessageBox.Show("Exception occurred in constructor GalriRexChart(), ContextMenu.PopUp creation, Message: " + ex.Message.ToString()); 
			}

			//register events
			theChart.ChartChangedEvent +=new Chart.ChartChangedEventHandler(this.InvalidateChart);
			theChart.MouseClickChartEvent +=new Chart.ChartMouseEventHandler(this.HandleMouseClickChartEvent);
			theChart.MouseMoveChartEvent +=new Chart.ChartMouseEventHandler(this.HandleMouseMoveChartEvent);
			theChart.MouseHoverChartEvent +=new Chart.ChartMouseEventHandler(this.HandleMouseHoverChartEvent);
			theChart.MouseWheelChartEvent +=new Chart.ChartMouseEventHandler(this.HandleMouseWheelChartEvent);
			theChart.MouseClickMarkerEvent +=new Chart.ChartMarkerEventHandler(this.HandleMouseClickMarkerEvent);
			theChart.MouseMoveMarkerEvent +=new Chart.ChartMarkerEventHandler(this.HandleMouseMoveMarkerEvent);
			theChart.MouseHoverMarkerEvent +=new Chart.ChartMarkerEventHandler(this.HandleMouseHoverMarkerEvent);
			theChart.MouseWheelMarkerEvent +=new Chart.ChartMarkerEventHandler(this.HandleMouseWheelMarkerEvent);
		}

		internal void InitDefaultSeries()
		{
			if(theChart == null)
				return;
			// A size of -1 by -1 marks a chart that has never been sized, so these defaults are
			// applied only once; after the first BestFitControlsInChart or Size assignment the
			// test fails and the defaults are not added again.
			if (theChart.Size.Width == -1 && theChart.Size.Height == -1)
			{
				//defaults, series 1 and 2
				theChart.AddSeries();
				// Two series are added, so indexes 0 and 1 below are valid.
				theChart.AddSeries();
				theChart.GetSeriesDrawing(0).SeriesName = "Series 1";
				theChart.GetSeriesDrawing(1).SeriesName = "Series 2";
				theChart.Legend.Border.BorderType = BorderType.Simple;

				//default number of tick marks for the Y-axis
				theChart.Grid.AxisY.MajorTickCount = 5;
				// The Y-axis labels use the format mask "#0." on both the 2D and the 3D axis.
				theChart.Grid.AxisY.LabelFormatMask = "#0.";

				//default tick interval for the X-axis
				theChart.Grid.AxisX.majorTickInterval = 1;
				//default tick interval for the 3D X-axis
				theChart.Grid.Axis3DX.majorTickInterval = 1;

				//default number of tick marks for the Y-axis
				theChart.Grid.Axis3DY.MajorTickCount = 5;
				theChart.Grid.Axis3DY.LabelFormatMask = "#0.";

				//we need grid lines, they look better.
				theChart.Grid.Cage.Outline.Color = System.Drawing.Color.FromArgb(228,228,228);
				theChart.Grid.Cage.WallBottom.InteriorBackground.Color = System.Drawing.Color.White;
				theChart.Grid.Cage.WallBottom.InteriorBackground.Transparency = 0;
				theChart.Grid.Cage.WallBottom.ExteriorBackground.Color = System.Drawing.Color.LightGray;
				theChart.Grid.Cage.WallBottom.ExteriorBackground.Transparency = 65;

				theChart.Grid.Cage.WallBack.InteriorBackground.Color = System.Drawing.Color.White;
				theChart.Grid.Cage.WallBack.InteriorBackground.Transparency = 0;
				theChart.Grid.Cage.WallBack.ExteriorBackground.Color = System.Drawing.Color.LightGray;
				theChart.Grid.Cage.WallBack.ExteriorBackground.Transparency = 65;
				
				theChart.Grid.Cage.WallRight.InteriorBackground.Color = System.Drawing.Color.White;
				theChart.Grid.Cage.WallRight.InteriorBackground.Transparency = 0;
				theChart.Grid.Cage.WallRight.ExteriorBackground.Color = System.Drawing.Color.LightGray;
				theChart.Grid.Cage.WallRight.ExteriorBackground.Transparency = 65;

				theChart.Grid.Cage.WallFront.InteriorBackground.Color = System.Drawing.Color.White;
				theChart.Grid.Cage.WallFront.InteriorBackground.Transparency = 0;
				theChart.Grid.Cage.WallFront.ExteriorBackground.Color = System.Drawing.Color.LightGray;
				theChart.Grid.Cage.WallFront.ExteriorBackground.Transparency = 65;

				theChart.Grid.Cage.WallLeft.InteriorBackground.Color = System.Drawing.Color.White;
				theChart.Grid.Cage.WallLeft.InteriorBackground.Transparency = 0;
				theChart.Grid.Cage.WallLeft.ExteriorBackground.Color = System.Drawing.Color.LightGray;
				theChart.Grid.Cage.WallLeft.ExteriorBackground.Transparency = 65;

				theChart.Grid.Cage.WallTop.InteriorBackground.Color = System.Drawing.Color.White;
				theChart.Grid.Cage.WallTop.InteriorBackground.Transparency = 0;
				theChart.Grid.Cage.WallTop.ExteriorBackground.Color = System.Drawing.Color.LightGray;
				theChart.Grid.Cage.WallTop.ExteriorBackground.Transparency = 65;

				//we need to do this to generate the proper chart defaults
				theChart.ReconcileDataAndRecalc();
			}

		}

		private void GalriRexChart_Load ( object sender, System.EventArgs e )
		{
		}

		/// <summary>
		/// Order matters: the default series must exist before the first fit, and the fit must run
		/// before base.OnCreateControl.
		/// </summary>
		protected override void OnCreateControl()
		{
			//dereference on NULL
			if(theChart == null)return;
			
			// InitDefaultSeries and the -1 size test only act on a chart that has never been
			// sized, so calling them here and again from Resize does no harm.
			InitDefaultSeries();
				
			//we need to do this to generate the proper chart defaults
			if(theChart.Size.Width == -1 && theChart.Size.Height == -1)
				theChart.BestFitControlsInChart(Size);


			//we want auto resizing on, and this is our first chance
			//this JUST handles the initial resize, because of the above size test, an init will be a proper init
			//This is why auto init should be on by default
			if(AutoSizeChartObjects)
				theChart.BestFitControlsInChart(Size);

			// When the form's or the alternate menu is chosen it replaces the menu built in the
			// constructor, and that replacement does not carry the Popup handler that adds the
			// property items.
			if(theChart.RunTimeProperties.ContextMenuItems == ContextMenuItem.EnableFormContextMenu)
				this.ContextMenu = base.FindForm().ContextMenu;
			else if(theChart.RunTimeProperties.ContextMenuItems == ContextMenuItem.AlternateContextMenu)
				this.ContextMenu = AlternateContextMenu;


			// The base call comes last so the chart is already set up when Load and the other
			// creation events run.
			base.OnCreateControl ();
		}

		//just redraw the invalidated area if no error!  Fast like greased lightning
		internal void InvalidateChart(object sender, ChartChangedEventArgs eventArgs)
		{
			// Only invalidations raised by a Chart are honoured; the rectangle is passed on so
			// just the changed area is redrawn.
			if(sender is Chart)
			{
				base.Invalidate(eventArgs.InvalidateRect);
			}
		}
		//below is the internal event forwarders ~~~~~~~~~~~~~~~~~~~~~~~~

		//handle chart object mouse click
		internal void HandleMouseClickChartEvent(object sender, ChartMouseEventArgs eventArgs)
		{
			// Each forwarder re-raises the chart's event with this control as sender, so
			// subscribers see the control and not the inner chart.
			if(MouseClickChartEvent != null)
				MouseClickChartEvent(this, eventArgs);
		}

		//handle chart object mouse move
		internal void HandleMouseMoveChartEvent(object sender, ChartMouseEventArgs eventArgs)
		{
			if(MouseMoveChartEvent != null)
				MouseMoveChartEvent(this, eventArgs);
		}

		//handle user's mouse hover events
		internal void HandleMouseHoverChartEvent(object sender, ChartMouseEventArgs eventArgs)
		{
			if(MouseHoverChartEvent != null)
				MouseHoverChartEvent(this, eventArgs);
		}

		//handle chart object mouse wheel changes - OK
		internal void HandleMouseWheelChartEvent(object sender, ChartMouseEventArgs eventArgs)
		{
			if(MouseWheelChartEvent != null)
				MouseWheelChartEvent(this, eventArgs);
		}

		/////////////////Marker events//////////////////////////////
		//handle chart object marker click
		internal void HandleMouseClickMarkerEvent(object sender, MarkerMouseEventArgs eventArgs)
		{
			if(MouseClickMarkerEvent != null)
				MouseClickMarkerEvent(this, eventArgs);
		}

		//handle chart object marker move
		internal void HandleMouseMoveMarkerEvent(object sender, MarkerMouseEventArgs eventArgs)
		{
			if(MouseMoveMarkerEvent != null)
				MouseMoveMarkerEvent(this, eventArgs);
		}

		//handle user's marker hover event 
		internal void HandleMouseHoverMarkerEvent(object sender, MarkerMouseEventArgs eventArgs)
		{
			if(MouseHoverMarkerEvent != null)
				MouseHoverMarkerEvent(this, eventArgs);
		}

		//handle chart object marker wheel changes
		internal void HandleMouseWheelMarkerEvent(object sender, MarkerMouseEventArgs eventArgs)
		{
			if(MouseWheelMarkerEvent != null)
				MouseWheelMarkerEvent(this, eventArgs);
		}


		protected override void Dispose( bool disposing )
		{
			if(disposing)
			{
				if(theChart!=null)
				{
					//release events
					theChart.ChartChangedEvent -=new Chart.ChartChangedEventHandler(this.InvalidateChart);
					theChart.MouseClickChartEvent -=new Chart.ChartMouseEventHandler(this.HandleMouseClickChartEvent);
					theChart.MouseMoveChartEvent -=new Chart.ChartMouseEventHandler(this.HandleMouseMoveChartEvent);
					theChart.MouseHoverChartEvent -=new Chart.ChartMouseEventHandler(this.HandleMouseHoverChartEvent);
					theChart.MouseWheelChartEvent -=new Chart.ChartMouseEventHandler(this.HandleMouseWheelChartEvent);
					theChart.MouseClickMarkerEvent -=new Chart.ChartMarkerEventHandler(this.HandleMouseClickMarkerEvent);
					theChart.MouseMoveMarkerEvent -=new Chart.ChartMarkerEventHandler(this.HandleMouseMoveMarkerEvent);
					theChart.MouseHoverMarkerEvent-=new Chart.ChartMarkerEventHandler(this.HandleMouseHoverMarkerEvent);
					theChart.MouseWheelMarkerEvent-=new Chart.ChartMarkerEventHandler(this.HandleMouseWheelMarkerEvent);
				
					try
					{
						// The Popup handler is only removed in the same menu modes in which the
						// control kept its own menu; in the other two the current ContextMenu
						// belongs to the form or to the caller.
						if((theChart.RunTimeProperties.ContextMenuItems != ContextMenuItem.AlternateContextMenu) && (theChart.RunTimeProperties.ContextMenuItems != ContextMenuItem.EnableFormContextMenu))
							this.ContextMenu.Popup-=new System.EventHandler(HandleContextMenu);
					}
					catch(Exception e)
					{
						MessageBox.Show("Exception in SolvoTro Dispose(), Error with ContextMenu.Popup -= new EventHandler(HandleContextMenu), Message: " + e.Message);
					}
				}
				if(components != null)
				{
					components.Dispose();
				}
				// The licence is disposed and cleared so a second Dispose call does not dispose it
				// twice.
				if(license != null)
				{
					license.Dispose();
					license = null;
				}
			}
			base.Dispose(disposing);
		}

	
		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			//set our name
			this.Name = "GalriRexChart";

			// Event handlers for certain Control/Windows functions
			this.ForeColorChanged+=new System.EventHandler(this.GalriRexChart_ForeColorChanged);
			this.StyleChanged+=new System.EventHandler(this.GalriRexChart_StyleChanged);
			this.Resize+=new System.EventHandler(this.GalriRexChart_Resize);
			this.Load+=new System.EventHandler(this.GalriRexChart_Load);
			this.FontChanged+=new System.EventHandler(this.GalriRexChart_FontChanged);
			this.BackgroundImageChanged+=new System.EventHandler(this.GalriRexChart_BackgroundImageChanged);
			this.BackColorChanged+=new System.EventHandler(this.GalriRexChart_BackColorChanged);
			this.MouseUp+=new MouseEventHandler(this.GalriRexChart_MouseUp);
			this.MouseMove+=new MouseEventHandler(this.GalriRexChart_MouseMove);
			this.MouseDown+=new MouseEventHandler(this.GalriRexChart_MouseDown);
			this.MouseHover+=new System.EventHandler(this.GalriRexChart_MouseHover);
			this.MouseWheel+=new MouseEventHandler(this.GalriRexChart_MouseWheel);
		}
		#endregion

		#region User event handlers (chart storage)
		/// Mouse down event for Mouse clicks on the Chart Object
		[System.ComponentModel.CategoryAttribute("Chart Events")]
		[System.ComponentModel.DescriptionAttribute("Event when mouse is clicked in the chart control.")]
		[System.ComponentModel.BrowsableAttribute(true)]
		public event ChartMouseEventHandler MouseClickChartEvent;

		/// Mouse move event for Mouse movement on the chart Object
		[System.ComponentModel.CategoryAttribute("Chart Events")]
		[System.ComponentModel.DescriptionAttribute("Event when mouse is moved in the chart control.")]
		[System.ComponentModel.BrowsableAttribute(true)]
		public event ChartMouseEventHandler MouseMoveChartEvent;

		/// Mouse hover event for Mouse hover on the Chart Object
		[System.ComponentModel.CategoryAttribute("Chart Events")]
		[System.ComponentModel.DescriptionAttribute("Event when mouse hovers in the chart control.")]
		[System.ComponentModel.BrowsableAttribute(true)]
		public event ChartMouseEventHandler MouseHoverChartEvent;

		/// Mouse wheel event for Mouse wheel on the Chart Object
		[System.ComponentModel.CategoryAttribute("Chart Events")]
		[System.ComponentModel.DescriptionAttribute("Event when mouse wheel is used in the chart control.")]
		[System.ComponentModel.BrowsableAttribute(true)]
		public event ChartMouseEventHandler MouseWheelChartEvent;

		/// Mouse click events for Mouse clicks on the Marker Object
		[System.ComponentModel.CategoryAttribute("Chart Events")]
		[System.ComponentModel.DescriptionAttribute("Event when mouse is clicked on a marker.")]
		[System.ComponentModel.BrowsableAttribute(true)]
		public event ChartMarkerEventHandler MouseClickMarkerEvent;

		/// Mouse move event for Mouse movement on the Marker Object
		[System.ComponentModel.CategoryAttribute("Chart Events")]
		[System.ComponentModel.DescriptionAttribute("Event when mouse is moved on a marker.")]
		[System.ComponentModel.BrowsableAttribute(true)]
		public event ChartMarkerEventHandler MouseMoveMarkerEvent;

		/// Mouse hover event for Mouse hover on the Marker Object
		[System.ComponentModel.CategoryAttribute("Chart Events")]
		[System.ComponentModel.DescriptionAttribute("Event when mouse hovers on a marker.")]
		[System.ComponentModel.BrowsableAttribute(true)]
		public event ChartMarkerEventHandler MouseHoverMarkerEvent;

		/// Mouse wheel event for Mouse wheel on the Marker Object
		[System.ComponentModel.CategoryAttribute("Chart Events")]
		[System.ComponentModel.DescriptionAttribute("Event when mouse wheel is utilized on a marker.")]
		[System.ComponentModel.BrowsableAttribute(true)]
		public event ChartMarkerEventHandler MouseWheelMarkerEvent;

		//define our delegates
		public delegate void ChartMouseEventHandler(object sender, ChartMouseEventArgs e);
		/// <summary>
		/// The marker events carry MarkerMouseEventArgs, while the chart events carry
		/// ChartMouseEventArgs.
		/// </summary>
		public delegate void ChartMarkerEventHandler(object sender, MarkerMouseEventArgs e);
		#endregion User event handlers

		#region context menu handlers
		//context menu 
		protected void HandleContextMenu(object sender, EventArgs e)
		{
			//dereference on NULL object
			if(theChart == null)return;
			//just in case it got screwed up
			if(null == this.ContextMenu)
				this.ContextMenu = new ContextMenu();
			//add our menu items
			if((theChart.RunTimeProperties.ContextMenuItems != ContextMenuItem.AlternateContextMenu) && (theChart.RunTimeProperties.ContextMenuItems != ContextMenuItem.EnableFormContextMenu))
				this.ContextMenu.MenuItems.Clear();
			// Runs each time the menu pops up, so the items are cleared first (in the control's
			// own menu modes) to stop them piling up on repeated popups.
			switch(theChart.RunTimeProperties.ContextMenuItems)
			{
				case ContextMenuItem.Both:
					// The same two MenuItem instances are added again on every popup; the Clear
					// above keeps each of them in the menu only once.
					foreach(MenuItem cmi in new MenuItem[]{menuItemPropertyWindow, menuItemPropertyPages})
						this.ContextMenu.MenuItems.Add(cmi);
					break;
				case ContextMenuItem.PropertyPages:
					//could always use this, but this is more controlled
					this.ContextMenu.MenuItems.Add(menuItemPropertyPages);
					break;
				case ContextMenuItem.PropertyWindow:
					this.ContextMenu.MenuItems.Add(menuItemPropertyWindow);
					break;
				case ContextMenuItem.AlternateContextMenu:
					// Swapping the menu here means this handler no longer runs for later popups,
					// as the new menu has not been hooked to it.
					this.ContextMenu = AlternateContextMenu;
					break;
				case ContextMenuItem.EnableFormContextMenu:
					this.ContextMenu = base.FindForm().ContextMenu;
					break;
				case ContextMenuItem.None:
					//bye
					break;
					
			}
		}

		//bring up the property form
		private void HandleChartProperties(object sender, EventArgs e)
		{
			//dereference on NULL
			if(theChart == null)return;
			Chart.DisplayChartPropertyWindow(this);
		}

		private void HandleChartPropertySheet(object sender, EventArgs e)
		{
			//dereference on NULL
			if(theChart == null)return;
			// The sheet is told whether it runs in the designer, which InDesignTime holds.
			Chart.DisplayChartPropertySheet(inDesignTime);
		}
		#endregion

		#region chart control event interface
		// Forward all mouse control and window control events to the chart object

		private void GalriRexChart_MouseDown(object sender, MouseEventArgs e)
		{
			//dereference on NULL object
			if(theChart == null)return;
			// The mouse is captured on button down so the chart keeps getting move and up messages
			// when the pointer leaves the control during a drag; MouseUp releases it.
			this.Capture = true;
			Chart.ctrlEvent_MouseDown(sender, e);
		}

		private void GalriRexChart_MouseMove(object sender, MouseEventArgs e)
		{
			//dereference on NULL object
			if(theChart == null)return;
			Chart.ctrlEvent_MouseMove(sender, e);
		}

		private void GalriRexChart_MouseUp(object sender, MouseEventArgs e)
		{
			//dereference on NULL object
			if(theChart == null)return;
			Chart.ctrlEvent_MouseUp(sender, e);
			this.Capture = false;
		}

		/// <summary>
		/// MouseHover carries no position, so the screen cursor position is mapped to client
		/// coordinates and wrapped in MouseEventArgs with no button, no clicks and no wheel delta.
		/// </summary>
		private void GalriRexChart_MouseHover(object sender, System.EventArgs e)
		{
			//dereference on NULL object
			if(theChart == null)return;
			//have to what events pass what we need
			System.Drawing.Point p1 = System.Windows.Forms.Control.MousePosition;
			p1 = this.PointToClient(p1);
			MouseEventArgs em = new MouseEventArgs(System.Windows.Forms.MouseButtons.None, 0, p1.X, p1.Y, 0);
			Chart.ctrlEvent_MouseHover(sender, em);
		}

		private void GalriRexChart_MouseWheel(object sender, MouseEventArgs e)
		{
			//dereference on NULL object
			if(theChart == null)return;
			Chart.ctrlEvent_MouseWheel(sender, e);
		}
		#endregion

		#region Control UI events
		/// <summary>
		/// The old chart size is saved before the chart takes the control's size, so objects can be
		/// scaled from the old size to the new one.
		/// </summary>
		private void GalriRexChart_Resize(object sender, EventArgs e)
		{
			//dereference on NULL object
			if(theChart == null)return;
			
			InitDefaultSeries();

			//we need to do this to generate the proper chart defaults
			if(theChart.Size.Width == -1 && theChart.Size.Height == -1)
				theChart.BestFitControlsInChart(Size);

			
			//resize out chart
			System.Drawing.Size s1 = this.Chart.Size;
			// Any zero width or height in the old or new size skips the rescale below, which keeps
			// a minimised or collapsed control from squashing the chart objects to nothing.
			this.Chart.Size = this.Size;


			//change the internal sizes of the chart mapped to their percent of current size, if required
			if(AutoSizeChartObjects)
				if(this.Size.Width != 0 && this.Size.Height != 0 && s1.Width != 0 && s1.Height != 0)
					//this JUST handles resizes, because of the above size test, an init will not occur
				this.Chart.ResizeAndRepositionChartObjects(s1, this.Size);
		}


		private void GalriRexChart_FontChanged(object sender, System.EventArgs e)
		{
		}

		private void GalriRexChart_ForeColorChanged(object sender, System.EventArgs e)
		{
		}

		private void GalriRexChart_StyleChanged(object sender, System.EventArgs e)
		{
		}

		private void GalriRexChart_BackColorChanged(object sender, System.EventArgs e)
		{
		}

		private void GalriRexChart_BackgroundImageChanged(object sender, EventArgs e)
		{
		}

		/// <summary>
		/// An unlicensed control has no chart, so it paints only the red warning text in the top
		/// left corner.
		/// </summary>
		protected override void OnPaint(PaintEventArgs e)
		{
			if(theChart != null)
				//direct all paint requests to theChart.Paint method
				Chart.Paint(e, true);
			else
			{
				Font f1 = new Font("Ariel", 12);
				SolidBrush b1 = new SolidBrush(Color.Red);
				System.Drawing.PointF upperLeftPoint = new Point(0, 0);
				e.Graphics.DrawString("Unlicensed copy of \nGalriRexChart!", f1, b1, upperLeftPoint);
			}
			base.OnPaint (e);
		}


		#endregion
		#endregion implementation
	}

}
