using System;
using System.ComponentModel;

using ELDENIA.DataStore;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
	/// <summary>
	/// Description of Component.
	/// </summary>
	public abstract class Component : DSBase, IComponent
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
			// Builds the schema lazily with a null prefix on first access; the check is not
			// locked, so concurrent first calls may each build it.
			get{if(m_TypeProperties==null){m_TypeProperties = SerializableObject.GetTypeProperties(typeof(Component), null);} return m_TypeProperties;} 
		}

		#endregion

		#region "-- public --"


		/// <summary>
		/// Component SubClass
		/// </summary> 
		/// <remarks>Must Be Defined in Derived Classes</remarks>
		public virtual System.String SubClass
		{
			// Derived types override this to report their own kind name.
			get{ return "Component" ;}
		}
		

		#endregion

		#endregion

		#region Properties

		#region Data Members
		#endregion

		#endregion
		
		#region Events

		#endregion
	}
}
