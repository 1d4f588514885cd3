using System;
using System.Collections.Generic;
using System.Xml.Serialization;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
		/// <summary>
		/// .NET representation of the Arena 'Transporter.Connector' Object.
		/// </summary>
	
		public class Connector : SimSceneNode
		{
        /// <summary>
        /// This prefix becomes the ClassID and is passed to GetTypeProperties; Route and
        /// NetworkLink hide it with their own prefixes.
        /// </summary>
        public const string IdPrefix = "4E";
			
			#region Static Type Information and Accessors
			private static TypePropertiesArray m_TypeProperties;
			
			public new static TypePropertiesArray TypePropertiesInfo
			{
				get {return m_TypeProperties;}
			}
			
			static Connector()
        {
        	// Built once in the static constructor, so TypePropertiesInfo is never null.
        	m_TypeProperties = GetTypeProperties(typeof(Connector), IdPrefix);
        }
			#endregion
			
			
      protected override TypePropertiesArray TypeProperties
      {
          get {return m_TypeProperties;}
      }
			
			protected override string ClassID
			{
				get { return IdPrefix; }
			}
			#region Objects and Collections
			/*Properties*/
			
			public override string SubClass
        {
            get { return "Connector"; }
        }
			
			#region Public Properties
        /// <summary>
        /// The color of this Connector.
        /// </summary>
        [DataProperty(9)]
        public int Color								
        	{
        		// The slots 9, 12 and others are cast directly, so they must hold boxed values of
        		// the right type.
        		get { return (int)Properties[9]; }
        		set { SetProperty(9, value); }
        	}
			
        /// <summary>
        /// Parameter to specify the pattern offset along the path of this Connector.
        /// </summary>
        [DataProperty(10)][DefaultValue((double)0)]
        public double LinePatternOffset								
        	{
        		get { return (double)Properties[10]; }
        		set { SetProperty(10, value); }
        	}
			
        /// <summary>
        /// Parameter to specify the pattern width (2D) of this Connector.
        /// </summary>
        [DataProperty(11)][DefaultValue((double)10)]
        public double LinePatternWidth								
        	{
        		get { return (double)Properties[11]; }
        		set { SetProperty(11, value); }
        	}
			
        /// <summary>
        /// Rotate this connector
        /// </summary>
        [DataProperty(12)]
        public bool Rotate								
        	{
        		get { return (bool)Properties[12]; }
        		set { SetProperty(12, value); }
        	}
			
			    /// <summary>
        /// id of Location object that this Connector Connects From. This Location object will be;
        /// b. LocationBlock if this transporter is part of a transporter network
        /// </summary>
        [DataProperty(13, PropertyName = "FromLocation", Validate=false), ReferenceProperty]
        public string FromLocationID
        {
            // Read only; the ID is changed only through the FromLocation setter, which writes slot
            // 13.
            get { return (string)Properties[13]; }
        }

        /// <summary>
        /// Location object that this Connector Connects From. This Location object will be;
        /// b. LocationBlock if this transporter is part of a transporter network
        /// </summary>

        [SingleReferenceProperty]
        [XmlIgnore]
        public Location FromLocation
        {
            get
            {
                // Checked first, so reading the reference after disposal throws instead of looking
                // up a stale ID.
                if (IsDisposed)
                {
                    throw new ObjectDisposedException("Connector");
                }

                return (Location)GetReferenceProperty(FromLocationID);
            }
            set
            {
                SetReferenceProperty(13, value);
            }
        }


			
			    /// <summary>
        /// id of ResourceFile object that specifies LinePatternBitmap
        /// </summary>
        [DataProperty(14, PropertyName = "LinePatternBitmap", Validate=false), ReferenceProperty]
        public string LinePatternBitmapID
        {
            get { return (string)Properties[14]; }
        }

        /// <summary>
        /// ResourceFile object that specifies LinePatternBitmap
        /// </summary>

        [SingleReferenceProperty]
        [XmlIgnore]
        public ResourceFile LinePatternBitmap
        {
            get
            {
                if (IsDisposed)
                {
                    throw new ObjectDisposedException("Connector");
                }

                // Unlike the location lookups, this one also passes a type prefix, "47", with the
                // ID.
                return (ResourceFile)GetReferenceProperty("47", LinePatternBitmapID);
            }
            set
            {
                SetReferenceProperty(14, value);
            }
        }


			
			    /// <summary>
        /// List of Point objects selected that specifies this object's geometry
        /// </summary>
        [ObjectProperty(15)]
        public ConnectorPoints Points
        {
            // The Points collection is stored in slot 15; ToArray below reads from it.
            get { return (ConnectorPoints)Properties[15]; }
        }


			
			    /// <summary>
        /// id of Location object that this Connector Connects To. This Location object will be;
        /// b. LocationBlock if this transporter is part of a transporter network
        /// </summary>
        [DataProperty(16, PropertyName = "ToLocation", Validate=false), ReferenceProperty]
        public string ToLocationID
        {
            get { return (string)Properties[16]; }
        }

        /// <summary>
        /// Location object that this Connector Connects To. This Location object will be;
        /// b. LocationBlock if this transporter is part of a transporter network
        /// </summary>

        [SingleReferenceProperty]
        [XmlIgnore]
        public Location ToLocation
        {
            get
            {
                if (IsDisposed)
                {
                    throw new ObjectDisposedException("Connector");
                }

                // May be null, for example after a cut.
                return (Location)GetReferenceProperty(ToLocationID);
            }
            set
            {
                SetReferenceProperty(16, value);
            }
        }
			#endregion
			#endregion

			#region Special Implementations
			public virtual string GetName()
			{
			    // Both ends are checked first; each name is read only when its location is not
			    // null.
			    if (FromLocation != null && ToLocation != null) //note: ToLocation can be null after cut
			    {
			        return string.Format("{0}, {1}", FromLocation.Name, ToLocation.Name);
			    }
			    else if (FromLocation == null)
			    {
			        //newly created connector type
			        return string.Format("New Connector");
			    }
			    else if (ToLocation == null)
			    {
			        //newly created connector attached to From Location
			        return string.Format("New Connector from {1}", GetType().ToString(), FromLocation.Name);
			    }
			    else
			    {
			        // Unreachable, because the branches above cover every null case.
			        return string.Format("");
			    }
			}

			public override ISceneElement[] ToArray()
			{
			    // The scene elements of a connector are its Points.
			    return Points.ToArray();
			}
			#endregion
			
		}
}
