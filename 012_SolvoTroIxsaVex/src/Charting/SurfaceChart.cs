/*
 * Holds the display options for surface charts: side walls and their fill, panel boundary lines,
 * filled panels, and scaled coloring between a minimum and a maximum color. Each setter stores its
 * value and raises a layout recalculation on every assignment, whether or not the value changed.
 * The side wall fill is a Background created and subscribed in the constructor, so its property
 * changes pass on as this object's own, and the finalizer detaches that handler. The options are
 * written to and read from XML elements in one fixed order.
 */
using System;
using System.Drawing;
using System.ComponentModel;
using System.Xml;
using System.Web.UI;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for SurfaceChart.
	/// </summary>
	[TypeConverter(typeof(SurfaceChartConverter))]
	[BrowsableAttribute(true), DescriptionAttribute("Expand to see 3D properties")]
	public class SurfaceChart : PropertyObject
    {
		private bool propSideWalls = false;
		[DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
		[DefaultValue(false)]
		[BrowsableAttribute(true), NotifyParentPropertyAttribute(true), DescriptionAttribute("Determines if side walls are rendered for surface charts.")]
		public bool SideWalls{
			get{ return this.propSideWalls;}
			set{ this.propSideWalls = value;
				FireRecalcLayoutEvent();}
		}

        /// <summary>
        /// The fill is created once in the constructor and exposed read-only, so callers edit the
        /// existing fill rather than replace it.
        /// </summary>
        private Background propSideWallsFill = null;
        [BrowsableAttribute(true), ReadOnlyAttribute(true), DescriptionAttribute("Expand to see properties for the side walls of surface chart."),
         NotifyParentPropertyAttribute(true), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), PersistenceMode(PersistenceMode.InnerProperty)]
        public Background SideWallsFill
        {
            get{return propSideWallsFill;}
        }

		private bool propBoundaryLines = true;
		[DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
		[DefaultValue(true)]
		[BrowsableAttribute(true), NotifyParentPropertyAttribute(true), DescriptionAttribute("Determines if surface chart panels have boundary lines.")]
		public bool BoundaryLines{
			get{ return this.propBoundaryLines;}
			set{ this.propBoundaryLines = value;
				FireRecalcLayoutEvent();}
		}

		private bool propFilledPanels = true;
		[DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
		[DefaultValue(true)]
		[BrowsableAttribute(true), NotifyParentPropertyAttribute(true), DescriptionAttribute("Determines if the background for surface chart panels are filled.")]
		public bool FilledPanels{
			get{ return this.propFilledPanels;}
			set{ this.propFilledPanels = value;
				FireRecalcLayoutEvent();}
		}

        private bool propUseScaledColor = false;
        [DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
        [DefaultValue(false)]
        [BrowsableAttribute(true), NotifyParentPropertyAttribute(true), DescriptionAttribute("Determines if the colors for surface chart panels are based on their value.")]
        public bool ScaledColor
        {
            get { return this.propUseScaledColor; }
            set
            {
                this.propUseScaledColor = value;
                FireRecalcLayoutEvent();
            }
        }

        private Color propMinColor = Color.White;
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        [BrowsableAttribute(true), NotifyParentPropertyAttribute(true), DescriptionAttribute("Specifies the color to use for the panel with the lowest value.")]
        public Color MinColor
        {
            get{return propMinColor;}
            set{propMinColor = value; FireRecalcLayoutEvent();}
        }
        /// <summary>
        /// The component model finds these methods by name (ShouldSerialize and Reset): the color
        /// is persisted only when it differs from White, and a reset restores White and raises a
        /// layout recalculation.
        /// </summary>
        private bool ShouldSerializeMinColor()
        {
            return (this.propMinColor != Color.White);
        }
        private void ResetMinColor()
        {
            this.propMinColor = Color.White;
            FireRecalcLayoutEvent();
        }

        private Color propMaxColor = Color.Black;
        [BrowsableAttribute(true), NotifyParentPropertyAttribute(true), DescriptionAttribute("Specifies the color to use for the panel with the highest value.")]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)]
        public Color MaxColor
        {
            get{return this.propMaxColor;}
            set{this.propMaxColor = value; FireRecalcLayoutEvent();}
        }
        /// <summary>
        /// This follows the same pattern as MinColor, with Black as the default.
        /// </summary>
        private bool ShouldSerializeMaxColor()
        {
            return (this.propMaxColor != Color.Black);
        }
        private void ResetMaxColor()
        {
            this.propMaxColor = Color.Black;
            FireRecalcLayoutEvent();
        }
		

		public SurfaceChart()
		{
            // Subscribing here lets changes to the side wall fill reach this chart's listeners
            // through PropertyChangedHandler.
            this.propSideWallsFill = new Background(0, Color.PaleGoldenrod);
            this.propSideWallsFill.PropertyChangedEvent += new PropertyChangedEventHandler(this.PropertyChangedHandler);
        }
        ~SurfaceChart()
        {
			// A new delegate built from the same target and method compares equal to the one
			// added, so this removes the handler attached in the constructor.
			propSideWallsFill.PropertyChangedEvent -= new PropertyChangedEventHandler(this.PropertyChangedHandler);
		}

		protected void PropertyChangedHandler(object sender, PropertyEventArgs e)
		{
			// The event args pass on unchanged, so listeners see the fill's own change details.
			this.FirePropertyChangedEvent(e);
		}

		/// <summary>
		/// Writes sideWalls, boundaryLines and filledPanels in a fixed order, then the side-wall
		/// fill, then scaledColor, minColor and maxColor; SerializeFromElement reads them back in
		/// the same order, so both must change together.
		/// </summary>
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			// Any exception stops writing silently, leaving only the elements written so far.
			try
			{
				writer.WriteElementString("sideWalls", this.SideWalls.ToString());
				writer.WriteElementString("boundaryLines", this.BoundaryLines.ToString());
				writer.WriteElementString("filledPanels", this.FilledPanels.ToString());
				this.SideWallsFill.SerializeToTemplate(writer, flags, "sideWallsFill");
				writer.WriteElementString("scaledColor", this.ScaledColor.ToString());
				// Colors are stored as signed ARGB integers, which keeps alpha: opaque white is
				// written as -1 and opaque black as -16777216.
				writer.WriteElementString("minColor", this.MinColor.ToArgb().ToString());
				writer.WriteElementString("maxColor", this.MaxColor.ToArgb().ToString());
			}
			catch(Exception){}
		}

		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			// Values go through the setters, so each of the six property assignments raises a
			// layout recalculation; an exception ends reading silently, keeping values already
			// read and leaving later properties unchanged.
			try
			{
				this.SideWalls = Convert.ToBoolean(reader.ReadElementString("sideWalls"));
				this.BoundaryLines = Convert.ToBoolean(reader.ReadElementString("boundaryLines"));
				this.FilledPanels = Convert.ToBoolean(reader.ReadElementString("filledPanels"));
				this.SideWallsFill.SerializeFromTemplate(reader, flags, "sideWallsFill");
				this.ScaledColor = Convert.ToBoolean(reader.ReadElementString("scaledColor"));
				// FromArgb rebuilds the full ARGB value written by SerializeToElement, so -1 reads
				// back as opaque white.
				this.MinColor = Color.FromArgb(Convert.ToInt32(reader.ReadElementString("minColor")));
				this.MaxColor = Color.FromArgb(Convert.ToInt32(reader.ReadElementString("maxColor")));
			}
			catch(Exception){}
		}
	}
}
