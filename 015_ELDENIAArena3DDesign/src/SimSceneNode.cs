using System;
using System.ComponentModel;
using System.Drawing.Drawing2D;
using System.Xml.Serialization;
using System.Windows.Forms;
using System.Diagnostics.CodeAnalysis;

using ELDENIA.DataStore;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
	/// <summary>
	/// Description of SimSceneNode.
	/// </summary>
	public abstract class SimSceneNode : SceneNode
	{

		#region Private Constructor

		#endregion

		#region Private Methods

		#endregion

		#region Public Methods

		#region "-- protected --"

		/// <summary>
		/// Enables lazy loading of the type definition
		/// </summary>
		private static TypePropertiesArray m_TypeProperties;
		
		/// <summary>
		/// Returns the schema definition for the base class
		/// </summary>
		public static TypePropertiesArray TypePropertiesInfo 
		{ 
			// Lazy schema with no prefix, the same pattern as the other abstract bases.
			get{if(m_TypeProperties==null){m_TypeProperties = SerializableObject.GetTypeProperties(typeof(SimSceneNode), null);} return m_TypeProperties;} 
		}

		#endregion

		#region "-- public --"


		/// <summary>
		/// SimSceneNode SubClass
		/// </summary> 
		/// <remarks>Must Be Defined in Derived Classes</remarks>
		public override System.String SubClass
		{
			get{ return "SimSceneNode" ;}
		}
		

		#endregion

		#endregion

		#region Properties

		// Calulated

		#region Data Members
		/// <summary>
		/// The index of the model simulation block that should receive 
		/// run-time data for this object.  This identifier has no 
		/// geometric significance, it references a SIMAN model text 
		/// file and is useful for associating and updating objects in the 
		/// Model Presenter scene with the real-time data that the 
		/// simulation model produces.  If no simulation data will be associated with 
		/// this object, then this value can be ignored; if data will be associated with this 
		/// object, then this value indicates the appropriate index of the corresponding 
		/// item dictated in the associated SIMAN model file.  Typical uses of this 
		/// would be to associate artwork with scenario file values, or to draw path networks, 
		/// queues, resources, and other objects as 3 dimensional graphical components.
		/// </summary>
         [DataProperty(8)]
       public virtual System.Int32 SimIndex
        {
			// The index is stored as given with no range check, and any meaning is left to
			// whatever reads the simulation data.
			get{ return (System.Int32)this.Properties[8];}
			set{ SetProperty(8, value); }
        }
        		
		#endregion

		#endregion
		
		#region Events

		#endregion
	}
}
