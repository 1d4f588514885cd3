using System;
using System.Web.UI;
using System.Xml;
using System.Xml.Serialization;
using System.Collections;
using SolvoTro.IxsaVex;
using SolvoTro.IxsaVex.Engine3D;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for Cage
	/// </summary>
	[System.ComponentModel.TypeConverter(typeof(CageConverter))]
	[System.ComponentModel.Description("Expand to see 3D properties")]
	[System.ComponentModel.Browsable(true)]
	public class Cage : PropertyObject
	{
		#region Member Variables

		/// <summary>
		/// Structure of data that composes a cage (there are 6 of them)
		/// </summary>
		CageWall propWallBottom= null;
		CageWall propWallBack= null;
		CageWall propWallRight= null;
		CageWall propWallFront= null;
		CageWall propWallLeft= null;
		CageWall propWallTop= null;

		/// <summary>
		/// Various properties unique to the cage
		/// </summary>
		internal Rotation propRotation= new Rotation();
		internal int propWallThickness= 8;
		internal Line propOutline= null;
	
		#endregion member variables

		#region Constructor
		/// <summary>
		/// Bottom, back and left walls start visible; right, front and top start hidden. Every
		/// child forwards its changes through PropertyChangedHandler.
		/// </summary>
		public Cage()
		{
			propWallBottom= new CageWall(true);
			propWallBack= new CageWall(true);
			propWallRight=new CageWall(false);
			propWallFront=new CageWall(false);
			propWallLeft=new CageWall(true);
			propWallTop= new CageWall(false);
			propOutline= new Line();

			propWallBottom.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propWallBack.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propWallRight.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propWallFront.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propWallLeft.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propWallTop.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propRotation.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propOutline.PropertyChangedEvent += new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
		}
		
		/// <summary>
		/// Each new delegate compares equal to the one added in the constructor, so the removal
		/// matches.
		/// </summary>
		~Cage()
		{
			propWallBottom.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propWallBack.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propWallRight.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propWallFront.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propWallLeft.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propWallTop.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propRotation.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
			propOutline.PropertyChangedEvent -= new PropertyObject.PropertyChangedEventHandler(PropertyChangedHandler);
		}

		#endregion constructor


        /// <summary>
        /// Any Surface value that is not listed, not only Top, maps to the top wall.
        /// </summary>
        public CageWall GetCageWall(Surface surface)
        {
            CageWall cWall = null;
            switch(surface)
            {
                case Surface.Bottom:
                    cWall = this.WallBottom;
                    break;
                case Surface.Back:
                    cWall = this.WallBack;
                    break;
                case Surface.Right:
                    cWall = this.WallRight;
                    break;
                case Surface.Front:
                    cWall = this.WallFront;
                    break;
                case Surface.Left:
                    cWall = this.WallLeft;
                    break;
                default:
                    cWall = this.WallTop;
                    break;
            } // End: switch()

            return cWall;
        } // End: GetCageWall()

		#region Property Definitions

		[System.ComponentModel.Browsable(true)]
		[System.Web.UI.PersistenceMode(PersistenceMode.InnerProperty)]
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)]
		[System.ComponentModel.ReadOnly(true)]
		[System.ComponentModel.NotifyParentProperty(true)]
		[System.ComponentModel.Description("Expand to see properties for bottom wall of cage.")]
		public CageWall WallBottom
		{
			get
			{
				return propWallBottom;
			}
		}
		[System.ComponentModel.ReadOnly(true)]
		[System.ComponentModel.Browsable(true)]
		[System.Web.UI.PersistenceMode(PersistenceMode.InnerProperty)]
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)]
		[System.ComponentModel.Description("Expand to see properties for back wall of cage.")]
		[System.ComponentModel.NotifyParentProperty(true)]
		public CageWall WallBack
		{
			get
			{
				return propWallBack;
			}
		}
		[System.ComponentModel.ReadOnly(true)]
		[System.ComponentModel.Browsable(true)]
		[System.Web.UI.PersistenceMode(PersistenceMode.InnerProperty)]
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)]
		[System.ComponentModel.NotifyParentProperty(true)]
		[System.ComponentModel.Description("Expand to see properties for right wall of cage.")]
		public CageWall WallRight
		{
			get
			{
				return propWallRight;
			}
		}
		[System.ComponentModel.ReadOnly(true)]
		[System.ComponentModel.Browsable(true)]
		[System.ComponentModel.Description("Expand to see properties for front wall of cage.")]
		[System.Web.UI.PersistenceMode(PersistenceMode.InnerProperty)]
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)]
		[System.ComponentModel.NotifyParentProperty(true)]
		public CageWall WallFront
		{
			get
			{
				return propWallFront;
			}
		}
		[System.ComponentModel.ReadOnly(true)]
		[System.ComponentModel.Browsable(true)]
		[System.Web.UI.PersistenceMode(PersistenceMode.InnerProperty)]
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)]
		[System.ComponentModel.NotifyParentProperty(true)]
		[System.ComponentModel.Description("Expand to see properties for left wall of cage.")]
		public CageWall WallLeft
		{
			get
			{
				return propWallLeft;
			}
		}
		[System.ComponentModel.ReadOnly(true)]
		[System.ComponentModel.Browsable(true)]
		[System.Web.UI.PersistenceMode(PersistenceMode.InnerProperty)]
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)]
		[System.ComponentModel.NotifyParentProperty(true)]
		[System.ComponentModel.Description("Expand to see properties for top wall of cage.")]
		public CageWall WallTop
		{
			get
			{
				return propWallTop;
			}
		}
		[System.ComponentModel.ReadOnly(true)]
		[System.ComponentModel.Editor(typeof(RotationEditor), typeof(System.Drawing.Design.UITypeEditor))]
		[System.ComponentModel.Category("Rotation")]
		[System.ComponentModel.Browsable(true)]
		[System.Web.UI.PersistenceMode(PersistenceMode.InnerProperty)]
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)]
		[System.ComponentModel.Description("Expand to see the rotation properties or click button to pop up rotation editor.")]
		[System.ComponentModel.NotifyParentProperty(true)]
		public Rotation Rotation
		{
			get
			{
				return propRotation;
			}
		}
		/// <summary>
		/// The declared default is a float, while the property and the initial value of 8 are ints.
		/// </summary>
		[System.ComponentModel.NotifyParentProperty(true)]
		[System.ComponentModel.Description("Thickness to apply to all cage walls (device units, values 0 thru n).")]
		[System.ComponentModel.Browsable(true)]
		[System.ComponentModel.DefaultValue(8f)]
		public int WallThickness
		{
			get
			{
				return propWallThickness;
			}
			set
			{
				// Any value is stored without a range check, and a layout recalculation is raised
				// every time.
				propWallThickness= value;
				this.FireRecalcLayoutEvent();
			}
		}
		[System.ComponentModel.Browsable(true)]
		[System.Web.UI.PersistenceMode(PersistenceMode.InnerProperty)]
		[System.ComponentModel.ReadOnly(true)]
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)]
		[System.ComponentModel.NotifyParentProperty(true)]
		[System.ComponentModel.Description("Expand to see line properties for edges of the cage.")]
		public Line Outline
		{
			get
			{
				return propOutline;
			}
		}
		#endregion Property Definitions

		#region Property Change Handling

		/// <summary>
		/// PropertyChangedEvent handler for all subordinate objects.
		/// </summary>
		/// <param name="sender">
		/// The Sender of the event (should be the subordinate object)
		/// </param>
		/// <param name="propEv">
		/// Event Data
		/// </param>
		protected void PropertyChangedHandler(object sender, PropertyEventArgs propEv)
		{
			//Fire up the event to pass-off to Grid...
			FirePropertyChangedEvent(propEv);
		}

		#endregion Property Change Handling

		#region Serialize/Deserialize

        /// <summary>
        /// Saves data properties in this container into the specified XmlTextWriter.
        /// </summary>
        /// <param name="writer">XmlTextWriter to receive serialized data</param>
		/// <param name="flags">TemplateFlags argument to pass context info to descendants</param>
	    protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
        {
			// Element order must match SerializeFromElement exactly, because the reader consumes
			// elements in sequence.
			try
			{
				//Write Wall thickness
				writer.WriteElementString("wallThickness", WallThickness.ToString());

				//Serialize properties in children object 
				WallBottom.SerializeToTemplate(writer, flags, "wallBottom");
				WallBack.SerializeToTemplate(writer, flags, "wallBack");
				WallFront.SerializeToTemplate(writer, flags, "wallFront");
				WallLeft.SerializeToTemplate(writer, flags, "wallLeft");
				WallRight.SerializeToTemplate(writer, flags, "wallRight");
				WallTop.SerializeToTemplate(writer, flags, "wallTop");
				this.Rotation.SerializeToTemplate(writer, flags, "rotation");
                this.Outline.SerializeToTemplate(writer, flags, "outline");
			}
			catch(System.Exception)
			{
			}	
        }

        /// <summary>
        /// Extracts data for properties in this container from the specified XmlTextReader.
        /// </summary>
        /// <param name="reader">
        /// XmlTextReader positioned just before elements that should be
        /// deserialized.
        /// </param>
		/// <param name="flags">TemplateFlags argument to pass context info to descendants</param>
        protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
        {
			// ReadElementString expects wallThickness first, so templates with reordered elements
			// fail.
			try
			{
				//Read Wall thickness
				WallThickness = System.Convert.ToInt32(reader.ReadElementString("wallThickness"));

				//Deserialize properties in children object from "reader"
				WallBottom.SerializeFromTemplate(reader, flags, "wallBottom");
				WallBack.SerializeFromTemplate(reader, flags, "wallBack");
				WallFront.SerializeFromTemplate(reader, flags, "wallFront");
				WallLeft.SerializeFromTemplate(reader, flags, "wallLeft");
				WallRight.SerializeFromTemplate(reader, flags, "wallRight");
				WallTop.SerializeFromTemplate(reader, flags, "wallTop");
				this.Rotation.SerializeFromTemplate(reader, flags, "rotation");
				this.Outline.SerializeFromTemplate(reader, flags, "outline");
			}
			catch(System.Exception)
			{
			}	
        }

		#endregion Serialize/Deserialize

	}

	/// <summary>
	/// Summary description for CageWall
	/// </summary>
	[System.ComponentModel.TypeConverter(typeof(CageWallConverter))]
	[System.ComponentModel.Description("Expand to see 3D properties")]
	[System.ComponentModel.Browsable(true)]
	public class CageWall : PropertyObject
	{
		#region Member Variables

		/// <summary>
		/// A cage wall simply has a visibility flag (IsVisible) and two background properties;
		/// one for each side of the wall. (i.e. "matte" and/or "lighting").
		/// </summary>
		private bool propIsVisible;
		private Background propInteriorBackground=null;
		private Background propExteriorBackground=null;

		#endregion member variables

		#region Constructor
		/// <summary>
		/// Both background sides forward their changes upward, so edits to them reach the Cage and
		/// then the Grid.
		/// </summary>
		public CageWall(bool bIsVisible)
		{
			propInteriorBackground= new Background();
			propInteriorBackground.PropertyChangedEvent+=new PropertyChangedEventHandler(this.PropertyChangedHandler);

			propExteriorBackground= new Background();
			propExteriorBackground.PropertyChangedEvent+=new PropertyChangedEventHandler(this.PropertyChangedHandler);

			propIsVisible= bIsVisible;
		}

		~CageWall()
		{
			propInteriorBackground.PropertyChangedEvent-=new PropertyChangedEventHandler(this.PropertyChangedHandler);
			propExteriorBackground.PropertyChangedEvent-=new PropertyChangedEventHandler(this.PropertyChangedHandler);
		}

		#endregion constructor


		#region Property Definitions

		[System.ComponentModel.Browsable(true)]
		[System.ComponentModel.ReadOnly(true)]
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)]
		[System.ComponentModel.Description("Expand to see properties for interior side of cage wall.")]
		[System.Web.UI.PersistenceMode(PersistenceMode.InnerProperty)]
		[System.ComponentModel.NotifyParentProperty(true)]
		public Background InteriorBackground
		{
			get
			{
				return propInteriorBackground;
			}
		}
		[System.ComponentModel.Browsable(true)]
		[System.Web.UI.PersistenceMode(PersistenceMode.InnerProperty)]
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Content)]
		[System.ComponentModel.NotifyParentProperty(true)]
		[System.ComponentModel.ReadOnly(true)]
		[System.ComponentModel.Description("Expand to see properties for exterior side of cage wall.")]
		public Background ExteriorBackground
		{
			get
			{
				return propExteriorBackground;
			}
		}
		[System.ComponentModel.Browsable(true)]
		[System.ComponentModel.NotifyParentProperty(true)]
		[System.ComponentModel.DesignerSerializationVisibility(System.ComponentModel.DesignerSerializationVisibility.Visible)]
		[System.ComponentModel.Description("Set to true to turn wall on and false to hide the wall.")]
		public bool IsVisible
		{
			get
			{
				return propIsVisible;
			}
			set
			{
				// The new value is stored and layout is recalculated even when the value is
				// unchanged.
				propIsVisible= value;
				this.FireRecalcLayoutEvent();
			}
		}
		#endregion Property Definitions

		#region Property Change Handling

		/// <summary>
		/// PropertyChangedEvent handler for all subordinate objects.
		/// </summary>
		/// <param name="sender">
		/// The Sender of the event (should be the subordinate object)
		/// </param>
		/// <param name="propEv">
		/// Event Data
		/// </param>
		protected void PropertyChangedHandler(object sender, PropertyEventArgs propEv)
		{
			//Fire up the event to pass-off to Grid...
			FirePropertyChangedEvent(propEv);
		}

		#endregion Property Change Handling

		#region Serialize/Deserialize

		/// <summary>
		/// Saves data properties in this container into the specified XmlTextWriter.
		/// </summary>
		/// <remarks>
		/// Assumes writer is positioned inside an enclosing element, so
		/// this function should call writer.WriteElementString() to write its data
		/// </remarks>
		/// <param name="writer">XmlTextWriter to receive serialized data</param>
		/// <param name="flags">TemplateFlags argument to pass context info to descendants</param>
		protected override void SerializeToElement(XmlTextWriter writer, TemplateFlags flags)
		{
			try
			{
				//Write visibility flag
				writer.WriteElementString("isVisible", IsVisible.ToString());

				//Serialize properties in children object 
				InteriorBackground.SerializeToTemplate(writer, flags, "interiorBackground");
				ExteriorBackground.SerializeToTemplate(writer, flags, "exteriorBackground");
			}
			catch(System.Exception)
			{
			}	
		}

		/// <summary>
		/// Extracts data for properties in this container from the specified XmlTextReader.
		/// </summary>
		/// <param name="reader">
		/// XmlTextReader positioned just before elements that should be
		/// deserialized.
		/// </param>
		/// <param name="flags">TemplateFlags argument to pass context info to descendants</param>
		protected override void SerializeFromElement(XmlTextReader reader, TemplateFlags flags)
		{
			try
			{
				//Read Visibility flag
				IsVisible = System.Convert.ToBoolean(reader.ReadElementString("isVisible"));

				//Deserialize properties in children object from "reader"
				InteriorBackground.SerializeFromTemplate(reader, flags, "interiorBackground");
				ExteriorBackground.SerializeFromTemplate(reader, flags, "exteriorBackground");
			}
			catch(System.Exception)
			{
			}	
		}

		#endregion Serialize/Deserialize
	}

	/// <summary>
	/// Property container that manages a list of "axis" objects, keyed by
	/// AxisTypes. This object holds handles to all the pertinent dependent
	/// objects (axes).
	/// </summary>
	public class AxisList
	{
		/// <summary>
		/// The setter discards what it is given; the map can only be changed through the returned
		/// Hashtable.
		/// </summary>
		public System.Collections.Hashtable AxisMap
		{
			get
			{
				return axisMap;
			}
			set
			{
			}
		}

		#region Member Variables

		/// <summary>
		/// PropertyDescriptorCollection to store query results for all of the properties in 
		/// the subordinate objects.
		/// </summary>
		internal System.ComponentModel.PropertyDescriptorCollection axisPropCollection= null;

		private System.Collections.Hashtable axisMap= new System.Collections.Hashtable();
		
		#endregion Member variables

		public AxisList()
		{
		}

		/// <summary>
		/// Simply return the hash table which maps:
		///		Axis Type to handle: axisMap[AxisTypes] = Axis(axisType)
		///		where AxisTypes is an enumeration of all possible axes and
		///		Axis is a handle to an AxisBase object that has that
		///		AxisTypes value as its key.
		/// </summary>
		/// <returns></returns>
		public System.Collections.Hashtable GetAxisMap()
		{
			return axisMap;
		}

		/// <summary>
		/// An axis type with no entry returns null. The setter ignores assignments.
		/// </summary>
		public AxisBase this[AxisTypes axisType]
		{
			get
			{
				return (AxisBase) axisMap[axisType];
			}
			set
			{
			}
		}
	}
}
