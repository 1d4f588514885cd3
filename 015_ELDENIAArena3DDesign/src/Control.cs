using System;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
	/// <summary>
	/// Header for Control objects.
	/// </summary>
	public class Control : Component, IControl, IComponent
	{
		/// <summary>
		/// Control ID Prefix
		/// </summary>
		public const string IdPrefix = "2A";

		/// <summary>
		/// The type properties are built once per type from the attributes on this class, keyed by
		/// the prefix, so the slot numbers in the property attributes must stay in step with the
		/// indexes used in the getters.
		/// </summary>
		private static TypePropertiesArray m_TypeProperties = 
			SerializableObject.GetTypeProperties(typeof(Control), IdPrefix);

		/// <summary>
		/// Stores information about Serializable.TypeProperties.
		/// </summary>
		public static TypePropertiesArray TypePropertiesInfo
		{
			get
			{
				return m_TypeProperties;
			}
		}

		/// <summary>
		/// Gets the type properties object (overridden)
		/// </summary>
		protected override TypePropertiesArray TypeProperties
			{
			get
				{
				return m_TypeProperties;
				}
			}

		/// <summary>
		/// (internal) Gets the two character ID of the Control object.
		/// </summary>
		protected override string ClassID
		{
			get
			{
				return IdPrefix;
			}
		}

		/// <summary>
		/// (override) Gets a string that represents the object sub class.
		/// </summary>
		public override string SubClass
		{
			get {return "Control";}
		}
		/// <summary>
		/// Array of expressions, evaluated at run time
		/// </summary>
		[ArrayProperty(3)]
		public string[] Expressions
		{
			get
			{
				// The cast uses "as", so a value in slot 3 that is not a string array reads as
				// null rather than throwing.
				return Properties[3] as string[];
			}
			set
			{
				SetProperty(3, value);
			}
		}
		/// <summary>
		/// Zero based index of this control
		/// </summary>
		[DataProperty(4)]
		public int Index
		{
			get
			{
				// Unboxing with a direct cast throws if slot 4 holds null or a non-int value.
				return (int)Properties[4];
			}
			set
			{
				SetProperty(4, value);
			}
		}
		/// <summary>
		/// Name of this control at runtime
		/// </summary>
		[DataProperty(5)]
		public override string Name
		{
			get
			{
				return (string)Properties[5];
			}
			set
			{
				SetProperty(5, value);
			}
		}
		/// <summary>
		/// Control specific property bag of values and overrides
		/// </summary>
		[XmlAttribute]
		[DataProperty(6)]
		public string PropertyBag
		{
			get
			{
				return (string)Properties[6];
			}
			set
			{
				SetProperty(6, value);
			}
		}
        /// <summary>
        /// Type of control on layout
        /// </summary>
        [DataProperty(7)]
        public string Type
        {
            get
            {
                return (string)Properties[7];
            }
            set
            {
                SetProperty(7, value);
            }
        }
	}
}
