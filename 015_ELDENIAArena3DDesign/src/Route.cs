/*
 * Route: a Connector whose name must be unique among the objects of its parent collection. It adds
 * no properties, so geometry, locations and the inherited GetName come from Connector. Only
 * ClassID, SubClass and the static type table differ, and all of them are keyed by the "12"
 * prefix.
 */
using System;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
		/// <summary>
		/// .NET representation of the Arena 'Transporter.Route' Object.
		/// </summary>
	
		public class Route : Connector
		{
        /// <summary>
        /// This new const hides Connector's "4E"; ClassID and the static constructor below use this
        /// value.
        /// </summary>
        public new const string IdPrefix = "12";
			
			#region Static Type Information and Accessors
			private static TypePropertiesArray m_TypeProperties;
			
			public new static TypePropertiesArray TypePropertiesInfo
			{
				get {return m_TypeProperties;}
			}
			
			static Route()
        {
        	m_TypeProperties = GetTypeProperties(typeof(Route), IdPrefix);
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
            get { return "Route"; }
        }
			
			#region Public Properties
			
			
			[Uniqueness(Scope.ParentCollection)]
			public override string Name
			{
			    get { return base.Name; }
			    set { base.Name = value; }
			}
			#endregion
			#endregion

			#region Special Implementations
			#endregion
			
		}
}
