/*
 * Describes how a chart line looks and draws it with GDI+. It also holds the type converter that
 * shows a line as an expandable entry in a property grid, and a tab page with a spinning demo
 * chart. A Line keeps thickness, transparency, color and dash style; the property setters check
 * ranges and call FireChangedEvent only when a value really changes. Transparency is folded into
 * the color's alpha channel, so Color always holds the alpha that is drawn. Every Paint method
 * builds a fresh Pen from the current settings and disposes it after the single GDI+ call, and the
 * XML methods save and load the same four values in a fixed order.
 */
using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.Xml;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.ComponentModel.Design.Serialization;
using System.CodeDom;
using System.Data.Common;
using System.Xml.XPath;
using System.Xml.Schema;
using System.Xml.Serialization;



namespace SolvoTro.IxsaVex.Charting
{
	#region class Line

    /// <summary>
    /// Class for setting the appearance of a line
    /// </summary>
    /// <remarks>
    /// Not really intended to me instantiated directly, instead use the Line class of a Cage object
    /// </remarks>
	[System.ComponentModel.Description("Expand to see the Line Options"), System.ComponentModel.Browsable(true), System.ComponentModel.TypeConverter(typeof(SolvoTro.IxsaVex.Charting.LineConverter)), CLSCompliant(true)]
	public class Line : SolvoTro.IxsaVex.Charting.PropertyObject
	{
		#region private members

		/// <summary>
		/// These starting values match the DefaultValue attributes on Thickness, Transparency and
		/// DashStyle. Color has no such attribute, so ShouldSerializeColor and ResetColor take that
		/// role for it.
		/// </summary>
		float propThickness = 1;
		int propTransparency = 0;
		Color propColor = Color.Black;
        DashStyle propDashStyle = DashStyle.Solid;

		#endregion

		#region public properties

        /// <summary>
        /// Specifies the Thickness of the Line
        /// </summary>
		[System.ComponentModel.Category("Thickness"), System.ComponentModel.Description("Specifies the Thickness of the line."), System.ComponentModel.Browsable(true), System.ComponentModel.DefaultValue(1f), System.ComponentModel.NotifyParentProperty(true)]
		public float Thickness
		{
			get
			{
				return propThickness;
			}
			set
			{
				// Zero and negative widths are rejected. NaN also fails the comparison and throws.
				if(value > 0)
				{
					if(propThickness != value)
					{
						propThickness = value;
                        FireChangedEvent();
					}
				}
				else
				{
					throw new ArgumentOutOfRangeException("Invalid Thickness value passed to Line's set Thickness.");
				}
			}
		}

        /// <summary>
        /// Specifies the transparency (0-100%) of the line, where 0 is opaque, and '100' is completely transparent
        /// </summary>
		[System.ComponentModel.Browsable(true), System.ComponentModel.NotifyParentProperty(true), System.ComponentModel.DefaultValue(0), System.ComponentModel.Category("Transparency"), System.ComponentModel.Description("Specifies the transparency of the line (0-100%) where 0 is opaque and 100 is completely transparent.")]
		public int Transparency
		{
			get
			{
				return propTransparency;
			}
			set
			{
				// Accepts 0 to 100 inclusive. The alpha is recomputed before the change event
				// fires, so listeners already see the new color.
				if( (value >= 0) && (value <= 100) )
				{
					if(propTransparency != value)
					{
						propTransparency = value;
                        SetAlphaColor();
                        FireChangedEvent();
					}
				}
				else
				{
					throw new ArgumentOutOfRangeException("Invalid Transparency value passed to Line's set transparency.");
				}
			}
		}

		/// <summary>
		/// Specifies the color of the line
		/// </summary>
		[System.ComponentModel.Browsable(true), System.ComponentModel.Category("Color"), System.ComponentModel.NotifyParentProperty(true), System.ComponentModel.Description("Specifies the color used for the line.")]
		public Color Color
		{
			get
			{
				return propColor;
			}
			set
			{
				// Whatever alpha the given color carries is replaced by SetAlphaColor with the one
				// derived from Transparency. For example, with Transparency 50, assigning an
				// opaque Red stores Red with alpha 127.
				if(propColor != value)
				{
    				propColor = value;
                    SetAlphaColor();
                    FireChangedEvent();
				}
			}
		}

        /// <summary>
        /// A property grid and the designer find this method and ResetColor by their names. The
        /// color is persisted only when it differs from Color.Black.
        /// </summary>
        bool ShouldSerializeColor()
        {
            if(propColor == Color.Black)
                return false;
            else
                return true;
        }

        /// <summary>
        /// Sets the color back to black but keeps the current transparency, because SetAlphaColor
        /// runs after the assignment.
        /// </summary>
        void ResetColor()
        {
            propColor = Color.Black;
            SetAlphaColor();
            FireChangedEvent();
        }



		/// <summary>
		/// Specifies the drawing style of the line
		/// </summary>
		[System.ComponentModel.Description("Specifies the pattern to use for the line.")]
		[System.ComponentModel.Browsable(true)]
		[System.ComponentModel.NotifyParentProperty(true)]
		[System.ComponentModel.Category("Style")]
		[System.ComponentModel.DefaultValue(System.Drawing.Drawing2D.DashStyle.Solid)]
        public DashStyle DashStyle
		{
			get
			{
				return propDashStyle;
			}
			set
			{
				// Custom is the only value refused. Every other DashStyle is passed straight to
				// the Pen when drawing.
				if(value != DashStyle.Custom)
				{
					if(propDashStyle != value)
					{
						propDashStyle = value;
                        FireChangedEvent();
					}
				}
				else
				{
					throw new ArgumentOutOfRangeException("Invalid DashStyle value passed to Line's set DashStyle.");
				}
			}
		}

		#endregion

		#region constructors

		/// <summary>
		/// Empty constructor for non default Line objects
		/// </summary>
		public Line() : base()
		{

		}

		/// <summary>
		/// Simple constructor specifies just the color and thickness -- Transparency default to 0, and DrawStyle defaults to solid
		/// </summary>
		/// <param name="c">Line Color</param>
		/// <param name="thickness">Line thickness</param>
		public Line(Color c,float thickness) : base()
		{
			// The constructors write the fields directly. No range check, alpha derivation or
			// change event runs here, so the color keeps the alpha it was given.
			propColor = c;
			propThickness = thickness;
		}

		/// <summary>
		/// A little more complete constructor that specifies color thickness and draw style with no transparency (0)
		/// </summary>
		/// <param name="c">Line color</param>
		/// <param name="thickness">Line thickness</param>
        /// <param name="ds">Line dash style</param>
        public Line(Color c, float thickness, DashStyle ds)
			: base()
		{
			propColor = c;
			propThickness = thickness;
            propDashStyle = ds;
		}


		/// <summary>
		/// Constructor that specifies Color, Thickness, Transparency and DrawStyle
		/// </summary>
		/// <param name="c">Line color</param>
		/// <param name="thickness">Line thickness</param>
		/// <param name="transparency">Line transparency</param>
        /// <param name="ds">Line dash style</param>
        public Line(Color c, float thickness, int transparency, DashStyle ds)
			: base()
		{
			propColor = (Color)c;
			propThickness = thickness;
			propTransparency = transparency;
            propDashStyle = ds;
		}
		#endregion


        internal void SetAlphaColor()
        {
            // Maps transparency 0–100 onto alpha 255–0 using integer division. For example, 65
            // gives (35*255)/100 = 8925/100 = 89, 0 gives 255 and 100 gives 0.
            int alpha = ((100 - this.Transparency) * 255) / 100;

            // Writes the field and not the property, so there is no recursion back into the Color
            // setter and no second change event.
            propColor = Color.FromArgb(alpha, this.Color);
                
        }

        public void PaintLine(PaintEventArgs e, PointF startPoint, PointF endPoint)
		{
            Graphics g = e.Graphics;
            // Convenience overload for paint handlers. It only takes the Graphics from the event
            // arguments.
            PaintLine(g, startPoint, endPoint);
		}

        public void PaintLine(Graphics g, PointF startPoint, PointF endPoint)
        {
            // A new Pen is created for each call and disposed by the using block. Changes to the
            // properties therefore apply from the next draw on, and nothing is cached.
            using (Pen p = new Pen(this.Color,this.Thickness))
            {
                p.DashStyle = this.DashStyle;

                g.DrawLine(p, startPoint, endPoint);
            }
        }

        public void PaintPolygon(Graphics g, PointF[] points)
        {
            using (Pen p = new Pen(this.Color,this.Thickness))
            {
                p.DashStyle = this.DashStyle;

                // DrawPolygon closes the shape by joining the last point back to the first.
                g.DrawPolygon(p, points);
            }

        }

		

        public void PaintCurve(PaintEventArgs e, PointF[] points)
        {
            // Default tension of 0.1 keeps the curve close to the straight segments; a tension of
            // 0 would draw them exactly straight.
            float tension = 1.0f/10.0f;
            PaintCurve(e, points, tension);
        }
        
        public void PaintCurve(PaintEventArgs e, PointF[] points, float tension)
        {
            Graphics g = e.Graphics;

            using (Pen p = new Pen(this.Color, this.Thickness))
            {
                p.DashStyle = this.DashStyle;

                // DrawCurve passes through every point in the array and does not close the shape.
                g.DrawCurve(p, points, tension);
            }

        }

		public void PaintCircle(PaintEventArgs e, RectangleF circleRect)
		{
            Graphics g = e.Graphics;

            using (Pen p = new Pen(this.Color, this.Thickness))
            {
                p.DashStyle = this.DashStyle;

                // Draws the ellipse inscribed in the rectangle, so it is only a circle when the
                // width equals the height.
                g.DrawEllipse(p, circleRect);
            }
		}

		public void PaintPie(PaintEventArgs e, RectangleF pieRect, float startAngle, float sweepAngle)
		{
            Graphics g = e.Graphics;

            using (Pen p = new Pen(this.Color,this.Thickness))
            {
                p.DashStyle = this.DashStyle;

                // GDI+ measures both angles in degrees, clockwise from the positive x-axis.
                g.DrawPie(p, pieRect, startAngle, sweepAngle);
            }
		}

		public void PaintRect(PaintEventArgs e, RectangleF rect)
		{
            Graphics g = e.Graphics;

            using (Pen p = new Pen(this.Color,this.Thickness))
            {
                p.DashStyle = this.DashStyle;

                // The rectangle is passed as its four float parts rather than as a RectangleF.
                g.DrawRectangle(p, rect.X, rect.Y, rect.Width, rect.Height);
            }
		}

        public void PaintPath(PaintEventArgs e, GraphicsPath path)
        {
            // Passes the Graphics on to the overload below, so both overloads draw the same way.
            PaintPath(e.Graphics, path);
        }

        public void PaintPath(Graphics g, GraphicsPath path)
        {
            using(Pen p  = new Pen(this.Color, this.Thickness))
            {
                p.DashStyle = this.DashStyle;
                g.DrawPath(p, path);   
            }
        }

		public override string ToString()
		{
			string s;
			// Builds a tag-like text for display. Color.Name gives the color's name for named
			// colors and a hex ARGB value for others, and Thickness uses the current culture.
			s = "<Line> <";
			s += "Color=\"" + this.Color.Name + "\" ";
			s += "Transparency=\"" + this.Transparency + "\" ";
			s += "Thickness=\"" + this.Thickness+ "\" ";
			s += "DashStyle=\"" + this.DashStyle + "\" ";
			s += "/> </Line>";

			return s;
		}

        protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
        {
            try
            {
                // Thickness is written with the invariant culture; the reader also takes templates
                // written before under the current culture.
                writer.WriteElementString("thickness", this.Thickness.ToString(System.Globalization.CultureInfo.InvariantCulture));
                // Color is written as the signed 32-bit ARGB integer, so alpha, and with it the
                // transparency, is saved twice.
                writer.WriteElementString("transparency", this.Transparency.ToString());
                writer.WriteElementString("color", this.Color.ToArgb().ToString());
                writer.WriteElementString("dashStyle", this.DashStyle.ToString());
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// ReadElementString moves through the elements one by one, so the reads must stay in the
        /// same order the writer used. Each value goes through its property setter, which means
        /// ranges are checked and change events fire. If any read throws, the values already read
        /// stay applied, the rest keep their old values, and the exception is swallowed.
        /// </summary>
        protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
        {
            try
            {
                this.Thickness = (float)ReadNumber(reader.ReadElementString("thickness"));
                this.Transparency = Convert.ToInt32(reader.ReadElementString("transparency"));
                // Transparency is set before Color on purpose: the Color setter then applies the
                // just-loaded transparency to the saved ARGB value.
                this.Color = Color.FromArgb(Convert.ToInt32(reader.ReadElementString("color")));
                // Enum.Parse is told to ignore case, so "dot" and "Dot" both load.
                this.DashStyle = (DashStyle)Enum.Parse(typeof(DashStyle), reader.ReadElementString("dashStyle"), true);
            }
            catch (Exception)
            {
            }
        }
    }
	#endregion


	#region LineConverter

	/// <summary>
	/// Type converter that shows a Line as an expandable object.
	/// </summary>
    public class LineConverter : ExpandableObjectConverter
	{
        /// <summary>
        /// Whether or not we can convert this object to another
        /// </summary>
        /// <param name="context">Type descripttor context</param>
        /// <param name="destinationType">Type of the object</param>
        /// <returns>is this type convertable to another</returns>
		public override bool CanConvertTo(ITypeDescriptorContext context, Type destinationType)
		{
          // Returning false for InstanceDescriptor stops this converter from offering a
          // constructor call for designer code generation.
          if (destinationType == typeof(Line))
             return true;
          else if (destinationType == typeof(InstanceDescriptor))
             return false;

          return base.CanConvertTo(context, destinationType);
		}



        /// <summary>
        /// Is this type convertable from another
        /// </summary>
        /// <param name="context">Type descriptor context</param>
        /// <param name="sourceType">Type of the source object</param>
        /// <returns>Yes/No</returns>
		public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
		{
          // Reports that strings are accepted, but the actual conversion is left to the base
          // converter.
          if (sourceType == typeof(string))
             return true;

          return base.CanConvertFrom(context,sourceType);

		}


        /// <summary>
        /// Convert this object to another type
        /// </summary>
        /// <param name="context">Type descriptor context</param>
        /// <param name="culture">Culture information</param>
        /// <param name="value">value of the object</param>
        /// <param name="destinationType">type of the object</param>
        /// <returns></returns>
		public override object ConvertTo(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value, Type destinationType)
		{
            // An empty string makes the collapsed row of a Line in a property grid show nothing
            // instead of the type name; its values show only when expanded.
            if (destinationType == typeof(System.String) && value is Line)
            {
                return "";
            }
 			return base.ConvertTo(context, culture, value, destinationType);
		}

        /// <summary>
        /// Convert a string to this object
        /// </summary>
        /// <param name="context">Type descriptor context</param>
        /// <param name="culture">Culture information of the object</param>
        /// <param name="value">Value of the object</param>
        /// <returns></returns>
		public override object ConvertFrom(ITypeDescriptorContext context, System.Globalization.CultureInfo culture, object value)
		{
			return base.ConvertFrom(context, culture, value);
		}



        /// <summary>
        /// Whether or not we can retrieve the properties
        /// </summary>
        /// <param name="context">Type descriptor context</param>
        /// <returns></returns>
		public override bool GetPropertiesSupported(ITypeDescriptorContext context)
		{
			// Together with the expandable base converter, this lets a property grid list
			// Thickness, Transparency, Color and DashStyle as child rows.
			return true;
		}

	}
	#endregion


    #region AboutPage

    /// <summary>
    /// Property page showing information about the component.
    /// </summary>
    public class AboutPage : System.Windows.Forms.TabPage, SolvoTro.IxsaVex.Charting.IPropertyPage
    {
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.PictureBox chartRotatingArea;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Timer timer1;
        /// <summary>
        /// Set by InitPage together with chart.
        /// </summary>
        internal IxsaVexPropertySheet propSheet;
        internal Chart chart = null;
        /// <summary>
        /// Created along with the page and owned by it. It is configured in InitPage and then drawn
        /// into chartRotatingArea.
        /// </summary>
        internal Chart chartRotating = new Chart();
        /// <summary>
        /// Counts clicks on the demo chart. It runs from 0 to 7 and is reset to 0 on the seventh
        /// click.
        /// </summary>
        internal int curChartType = 0;

        /// <summary>
        /// Constructor
        /// </summary>
        public AboutPage()
        {
            InitializeComponent();
            this.Text = "About";
        }


        /// <summary>
        /// Inits the PropertyPage
        /// </summary>
        /// <param name="c">Chart element to set properties on</param>
        /// <param name="sheet">Property sheet containing this page</param>
        internal void InitPage(Chart c, IxsaVexPropertySheet sheet)
        {
            chart = c;
            propSheet = sheet;

            // The chart is sized to the picture box, and the grid with zero margins below fills it
            // completely, so the cage takes up the whole area.
            chartRotating.Size = this.chartRotatingArea.Size;

            chartRotating.ChartTitle.IsVisible = false;
            chartRotating.Legend.IsVisible = false;

            chartRotating.Grid.Background.Color = System.Drawing.SystemColors.Control;
            chartRotating.Grid.Location = new Point(0, 0);
            chartRotating.Grid.Size = new Size(this.chartRotatingArea.Size.Width, this.chartRotatingArea.Size.Height);

            // Three series are added so the 3D chart types have several rows to show.
            chartRotating.AddSeries();
            chartRotating.AddSeries();
            chartRotating.AddSeries();
            chartRotating.ChartType = ChartType.Line3D;
            chartRotating.Grid.Cage.Outline.Color = Color.FromArgb(228, 228, 228);
            chartRotating.Grid.MarginAxisBottom = 0;
            chartRotating.Grid.MarginAxisLeft = 0;
            chartRotating.Grid.MarginAxisRight = 0;
            chartRotating.Grid.MarginAxisTop = 0;
            chartRotating.Grid.Cage.WallBottom.InteriorBackground.Color = Color.Snow;
            chartRotating.Grid.Cage.WallBottom.InteriorBackground.Transparency = 0;
            chartRotating.Grid.Cage.WallBottom.ExteriorBackground.Color = Color.LightGray;
            // The exterior side of each wall is light gray at 65% transparency, which gives an
            // alpha of 89 through Line.SetAlphaColor.
            chartRotating.Grid.Cage.WallBottom.ExteriorBackground.Transparency = 65;


            chartRotating.Grid.Cage.WallBack.InteriorBackground.Color = Color.Snow;
            chartRotating.Grid.Cage.WallBack.InteriorBackground.Transparency = 0;
            chartRotating.Grid.Cage.WallBack.ExteriorBackground.Color = Color.LightGray;
            chartRotating.Grid.Cage.WallBack.ExteriorBackground.Transparency = 65;


            chartRotating.Grid.Cage.WallLeft.InteriorBackground.Color = Color.Snow;
            chartRotating.Grid.Cage.WallLeft.InteriorBackground.Transparency = 0;
            chartRotating.Grid.Cage.WallLeft.ExteriorBackground.Color = Color.LightGray;
            chartRotating.Grid.Cage.WallLeft.ExteriorBackground.Transparency = 65;

            // Tilts the cage by 10 degrees around the X axis once. After that the timer turns it
            // only around Y.
            chartRotating.Grid.Cage.Rotation.XAxisRotation += 10.0f;
            chartRotating.ReconcileDataAndRecalc();


            // 100 ms per tick at 1 degree per tick gives 10 degrees a second, so a full turn takes
            // 36 seconds.
            timer1.Interval = 100;
            // A WinForms control reports itself as not visible while any parent is hidden, so the
            // animation only runs while the page can actually be seen.
            if (chartRotatingArea.Visible == true)
                timer1.Start();
            else
                timer1.Stop();


        }

        /// <summary>
        /// Dispose method - just holding space
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                // timer1 was created inside this container, so disposing the container also
                // disposes the timer.
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Initializes the components of this tab - done by MS VShell - see the designer tab
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.chartRotatingArea = new System.Windows.Forms.PictureBox();
            this.label1 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            this.SuspendLayout();
            // 
            // chartRotatingArea
            // 
            this.chartRotatingArea.Location = new System.Drawing.Point(17, 17);
            this.chartRotatingArea.Name = "chartRotatingArea";
            this.chartRotatingArea.Size = new System.Drawing.Size(160, 160);
            this.chartRotatingArea.TabIndex = 1;
            this.chartRotatingArea.TabStop = false;
            this.chartRotatingArea.Click += new System.EventHandler(this.chartRotatingArea_Click);
            this.chartRotatingArea.Paint += new System.Windows.Forms.PaintEventHandler(this.chartRotatingArea_Paint);
            // 
            // label1
            // 
            this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.label1.Location = new System.Drawing.Point(180, 16);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(270, 130);
            this.label1.TabIndex = 2;
            this.label1.Text = "Example Software Company\n100 Main Street, Suite #1\nAnytown, ST, 00000" +
                "\nPhone: (555) 555-0100\nFax: (555) 555-0101\n\nSupport Email: support@vendor" +
                ".example\nSupport Phone: (555) 555-0102";
            // 
            // label2
            // 
            this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((System.Byte)(0)));
            this.label2.Location = new System.Drawing.Point(11, 190);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(400, 161);
            this.label2.TabIndex = 3;
            this.label2.Text = "Copyright 2002 - Example Software Company\nAll rights reserved.";
            // 
            // timer1
            // 
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // AboutPage
            // 
            this.Controls.AddRange(new System.Windows.Forms.Control[] {
                                                                         this.label2,
                                                                         this.label1,
                                                                         this.chartRotatingArea});
            this.Size = new System.Drawing.Size(500, 430);
            this.VisibleChanged += new System.EventHandler(this.AboutPage_VisibleChanged);
            this.ResumeLayout(false);

        }

        private void chartRotatingArea_Paint(object sender, System.Windows.Forms.PaintEventArgs e)
        {
            // The chart draws straight onto the picture box's paint surface whenever it is
            // invalidated.
            chartRotating.Paint(e, false);
        }


        private void timer1_Tick(object sender, System.EventArgs e)
        {
            // The angle simply keeps growing, one degree per tick. RecalcLayout has to run before
            // Invalidate so the repaint uses the new angle.
            chartRotating.Grid.Cage.Rotation.YAxisRotation += 1.0f;
            chartRotating.RecalcLayout();

            chartRotatingArea.Invalidate();
        }

        private void AboutPage_VisibleChanged(object sender, System.EventArgs e)
        {
            // Same check as in InitPage, so switching tabs pauses and resumes the spin.
            if (chartRotatingArea.Visible == true)
                timer1.Start();
            else
                timer1.Stop();

        }

        private void chartRotatingArea_Click(object sender, System.EventArgs e)
        {
            // Each click moves on to the next chart type. The order runs BarZCluster3D, Area3D,
            // BarStacked3DHorizontal, BarSimple3D, BarStackedPercent3DHorizontal, AreaStacked3D
            // and back to Line3D.
            curChartType++;

            switch (curChartType)
            {
                case 1:
                    {
                        chartRotating.ChartType = ChartType.BarZCluster3D;
                    } break;
                case 2:
                    {
                        chartRotating.ChartType = ChartType.Area3D;
                    } break;
                case 3:
                    {
                        chartRotating.ChartType = ChartType.BarStacked3DHorizontal;
                    } break;
                case 4:
                    {
                        chartRotating.ChartType = ChartType.BarSimple3D;
                    } break;
                case 5:
                    {
                        chartRotating.ChartType = ChartType.BarStackedPercent3DHorizontal;
                    } break;
                case 6:
                    {
                        chartRotating.ChartType = ChartType.AreaStacked3D;
                    } break;
                case 7:
                    {
                        chartRotating.ChartType = ChartType.Line3D;
                        // Resetting to 0 at Line3D makes the next click land on case 1 again,
                        // which closes the cycle of seven types.
                        curChartType = 0;
                    } break;
            }
            // The layout is rebuilt so the new type appears on the next paint; the timer's next
            // tick triggers that repaint.
            chartRotating.RecalcLayout();
        }

        /// <summary>
        /// Does nothing, because none of this page's contents need to be refreshed from the
        /// property sheet.
        /// </summary>
        public void UpdatePage()
        {
        }
    }

    #endregion
}
