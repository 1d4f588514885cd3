using System;
using System.Collections.Generic;
using System.Xml;
using System.Xml.Serialization;

using System.Windows.Forms;
using ELDENIA.DataStore;
using ELDENIA.DataStore.Engine;
using ELDENIA.DataStore.Common;

namespace ELDENIA.Arena3D.Design
{
	/// <summary>
	/// A design data object that is used to store information about a 
	/// Transporter in a model
	/// </summary>
	/// <remarks>
	/// Many of the object's transporter properties are set in Design 
	/// studio.  Other properties are dynamically sent from the simulation
	/// model at run time. These run time values are parsed into the system
	/// using a settings file.
	/// </remarks>
	public class Transporter : AnimatedObject
	{
		#region PrivateMembers
		//Xml schema type prefix. Identifies the type when serializing to Xml.
        public const string IdPrefix = "40";
        /// <summary>
        /// Creates the shared schema with prefix "40" for every ID issued to a Transporter.
        /// </summary>
        private static TypePropertiesArray m_TypeProperties = SerializableObject.GetTypeProperties(typeof(Transporter), IdPrefix);
       
		/// <summary>
		/// Cached per instance and filled only on first access through TransporterUnits.
		/// </summary>
		private TransporterTransporterUnits m_TransporterTransporterUnits;
		#endregion PrivateMembers

        #region Properties

		/// <summary>
		/// Returns the schema definition for the Transporter type
		/// </summary>
		/// <remarks>
		/// The schema defines the object's data properties, owned object 
		/// properties, and extension data files.
		/// </remarks>
		public static TypePropertiesArray TypePropertiesInfo 
		{ 
			get{ return Transporter.m_TypeProperties;} 
		}
        
		/// <summary>
		/// Returns the schema definition for this instance
		/// </summary>
		/// <remarks>
		/// The schema defines the object's data properties, owned object 
		/// properties, and extension data files.
		/// </remarks>
		protected override TypePropertiesArray TypeProperties
		{ 
			get{ return m_TypeProperties;} 
		}
        
		/// <summary>
		/// Xml schema type prefix.  Identifies the type when serializing to Xml.
		/// </summary>
		/// <remarks>
		/// The class id is combined with an integer value (unique within scope of
		/// the containing model) to form a string that uniquely identifies this
		/// object.
		/// </remarks>
		protected override string ClassID
		{
            get{ return Transporter.IdPrefix; }
        }
        
		/// <summary>
		/// Transporter SubClass
		/// </summary> 
		/// <remarks>Must Be Defined in Derived Classes</remarks>
		public override System.String SubClass
		{
			get{ return "Transporter" ;}
		}
		

        #endregion

		#region Data Members
		/// <summary>
		/// Unique Name
		/// </summary>
        [Uniqueness(Scope.Model, GenerateValue=true)]
		override public System.String Name
        {
			get{ return base.Name;}
			set{ base.Name = value;}
        }
        		
		
        /// <summary>
        /// Validate=false excludes this owned point from the validation pass.
        /// </summary>
        [ObjectProperty(11, Validate=false)]
        [SingleOwnerProperty]
        [AltType(typeof(RidePoint))]
        public ELDENIA.Arena3D.Design.RidePoint RidePoint
        {
			get{ return (ELDENIA.Arena3D.Design.RidePoint)this.Properties[11];}
        }
        public RidePoint SetRidePoint()
        {
            // Any existing ride point is removed first, so there is at most one, and the old one
            // is removed from the model for good.
            if (null != this.RidePoint)
                this.RemoveRidePoint();
            RidePoint newitem = Serializable.CreateNew(CreateOwnedObjectInitStructure(), typeof(RidePoint)) as RidePoint;
            // The new point is stored in slot 11 only after it has been created.
            this.SetProperty(11, newitem);
            return newitem;
        }

        /// <summary>
        /// Returns a new instance of an object, initialized with the specified 
        /// data.
		/// </summary>
		/// <param name="data">Serialized representation of RidePoint</param>
		/// <param name="type">Property on data to initialize value of the new object to</param>
        /// <returns>New RidePoint instance</returns>
        public RidePoint RenderRidePointXferString(string data, RenderType type)
        {
			return ELDENIA.DataStore.Engine.StreamableObject.RenderXferString(data, type, this, typeof(RidePoint)) as RidePoint;
        }
        
        /// <summary>
        /// Sets the value of the owned object to the RidePoint specified in the argument.
		/// </summary>
		/// <param name="root">RidePoint to initialize value of the new object to</param>
		/// <param name="type">A RenderType to use</param>
        public void PasteRidePoint(RidePoint root, RenderType type)
        {
			// Copies the pasted object from slot 11 of the source into slot 11 of this object, so
			// both indexes must match the RidePoint property.
			ELDENIA.DataStore.Engine.StreamableObject.PasteRenderedObject(this, 11, root, 11, type);
        }

        /// <summary>
        /// Sets the value of the owned object to the RidePoint as defined in 
        /// the specified xml template, returning the object created.
		/// </summary>
		/// <param name="data">String Containing Xml Template</param>
        /// <returns>Dynamically created RidePoint</returns>
        public RidePoint SetRidePointFromXmlTemplate(string data)
        {
			// New objects are given fresh IDs unless the overload below is told to keep the
			// template's IDs.
			return ELDENIA.DataStore.Engine.StreamableObject.CreateFromXmlTemplate<RidePoint>(data, this, 11, false);
        }
        /// <summary>
        /// Sets the value of the owned object to the RidePoint as defined in 
        /// the specified xml template, returning the object created.
		/// </summary>
		/// <param name="data">String Containing Xml Template</param>
        /// <param name="keepIds">Whether to keep the ids specified in the Xml Template</param>
        /// <returns>Dynamically created RidePoint</returns>
        public RidePoint SetRidePointFromXmlTemplate(string data, bool keepIds)
        {
			return ELDENIA.DataStore.Engine.StreamableObject.CreateFromXmlTemplate<RidePoint>(data, this, 11, keepIds);
        }
		
		/// <summary>
		/// Removes Owned RidePoint.  Destructively Removes 
		/// all data structures related to it from the model, 
		/// as well.
		/// </summary>
        public void RemoveRidePoint()
        {
            if (null != this.RidePoint)
                this.RidePoint.Remove();
        }
        
		[XmlIgnore()]
		public TransporterTransporterUnits TransporterUnits
		{
			get
			{
				if (null == m_TransporterTransporterUnits)
				{
					  // The object is created on first use and then reused, and it is not
					  // serialized because of XmlIgnore.
					  m_TransporterTransporterUnits = Serializable.CreateNew(new InitStructure(this.ObjectRoot, this), typeof(TransporterTransporterUnits)) as TransporterTransporterUnits;
				}	
				return m_TransporterTransporterUnits;
			}
		}
        #endregion
		
        /// <summary>
		/// Returns an array of scene elements that comprise the node.
		/// </summary>
		/// <returns>An array of ISceneElement</returns>
        public override ISceneElement[] ToArray()
        {
            if (null != this.RidePoint)
            {
                List<ISceneElement> elements = new List<ISceneElement>();

                // The template state meshes come first and the ride point elements follow them.
                ISceneElement[] baseElements = base.ToArray();
                if (null != baseElements)
                    elements.AddRange(baseElements);

                if (null != this.RidePoint)
                    elements.AddRange(this.RidePoint.ToArray());

                return elements.ToArray();
            }

            // With no ride point this returns the template meshes, which can be null.
            return base.ToArray();
        }
   }
}
