using System;
using System.Collections.Generic;
using System.Collections;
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
	/// Queue in a model
	/// </summary>
	/// <remarks>
	/// Many of the object's queue properties are set in Design 
	/// studio.  Other properties are dynamically sent from the simulation
	/// model at run time. These run time values are parsed into the system
	/// using a settings file.
	/// </remarks>
	public class Queue : HoldingArea
	{
		#region PrivateMembers
		//Xml schema type prefix. Identifies the type when serializing to Xml.
        public const string IdPrefix = "08";
        /// <summary>
        /// Creates the shared schema with prefix "08" for every ID issued to a Queue.
        /// </summary>
        private static TypePropertiesArray m_TypeProperties = SerializableObject.GetTypeProperties(typeof(Queue), IdPrefix);
       
		#endregion PrivateMembers

        #region Properties

		/// <summary>
		/// Returns the schema definition for the Queue type
		/// </summary>
		/// <remarks>
		/// The schema defines the object's data properties, owned object 
		/// properties, and extension data files.
		/// </remarks>
		public static TypePropertiesArray TypePropertiesInfo 
		{ 
			get{ return Queue.m_TypeProperties;} 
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
            get{ return Queue.IdPrefix; }
        }
        
		/// <summary>
		/// Queue SubClass
		/// </summary> 
		/// <remarks>Must Be Defined in Derived Classes</remarks>
		public override System.String SubClass
		{
			get{ return "Queue" ;}
		}
		

        #endregion

		#region Data Members
		/// <summary>
		/// Maximum time an entity will have to wait to get from a specific
		/// holding area (the queue) to the next one.  If this value is 0, then 
		/// there is no maximum time defined, otherwise this attribute takes 
		/// prevalence over the global arena setting "VehicleMaxWaitTimeAllowed". 
		/// </summary>
        [DefaultValue(0.000000D)]
        [DataProperty(14)]
        public System.Double MaxArrivalTime
        {
			// A value of 0 means no maximum is set, and negative values are not rejected here.
			get{ return (System.Double)this.Properties[14];}
			set{ SetProperty(14, value); }
        }
        
		/// <summary>
		/// The units in which the maximum arrival time is specified.
		/// </summary>
        [EnumProperty(15)]
        public TimeUnits MaxArrivalTimeUnits
        {
			get{ return (TimeUnits)this.Properties[15];}
			set{ SetProperty(15, value); }
        }
        
		/// <summary>
		/// Conditions this instance before write operations
		/// </summary>
		protected override void Validate()
		{
			// A missing unit is filled in as seconds before writing, so a saved queue always has a
			// unit for MaxArrivalTime.
			if(this.Properties[this.TypeProperties.GetIndex("MaxArrivalTimeUnits")]==null)
			{
				this.Properties[this.TypeProperties.GetIndex("MaxArrivalTimeUnits")] = TimeUnits.Seconds;
			}
			// The unit default is applied first, and the base then fills in the position and
			// rotation defaults.
			base.Validate();
		}
		/// <summary>
		/// Overrides HoldingArea Color property to add attributes.
		/// </summary>
		///<remarks>
		/// The Lower Byte Value is the Green Component; Middle Byte Value is the Blue Component;
		/// The Upper Byte Value is the Red Component
		/// </remarks>
        [DefaultValue(unchecked((int)0xFF0000FF))]
		override public System.Int32 Color
        {
			get{ return base.Color;}
			set{ base.Color = value;}
        }
        
		/// <summary>
		/// Unique Name
		/// </summary>
        [Uniqueness(Scope.Model, GenerateValue=true)]
		override public System.String Name
        {
			get{ return base.Name;}
			set{ base.Name = value;}
        }
        		
      		
        #endregion
    }
}
