/*
 * Named library item whose binary content lives outside its properties, in a stream section of the
 * root serializer keyed by the object's ID. Data reads and writes that section, and removing the
 * object also removes the section.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using System.IO;
using ELDENIA.DataStore;
using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
		/// <summary>
		/// .NET representation of the Arena 'Library.ResourceDependency' Object.
		/// </summary>
	
		public class ResourceDependency : DSBase
		{
        public const string IdPrefix = "57";
			
			#region Static Type Information and Accessors
			private static TypePropertiesArray m_TypeProperties;
			
			public new static TypePropertiesArray TypePropertiesInfo
			{
				get {return m_TypeProperties;}
			}
			
			static ResourceDependency()
        {
        	m_TypeProperties = GetTypeProperties(typeof(ResourceDependency), IdPrefix);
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
			
			public virtual string SubClass
        {
            get { return "ResourceDependency"; }
        }
			
			#region Public Properties
			
			[DataProperty(3), Uniqueness(Scope.ParentCollection)]
			public override string Name
			{
			    get { return (string)Properties[3]; }
			    set { SetProperty(3, value); }
			}
			#endregion
			
			/// <summary>
			/// For an ID of "R1" the key is "LibraryResource[R1].Data"; Data and
			/// RemoveObjectResources must share this key.
			/// </summary>
			protected string GetEmbeddedDataSectionID()
        {
            return string.Format("LibraryResource[{0}].Data", ID);
        }
        public Stream Data
        {
            get
            {
                StreamSection result = RootSerializer.Sections[GetEmbeddedDataSectionID()];
                // Returns null when no section has been stored yet.
                return result != null ? result.Stream : null;
            }
            set
            {
                // Creates the section on first assignment and replaces its stream afterwards.
                RootSerializer.Sections.AddOrUpdate(GetEmbeddedDataSectionID(), value);
            }
        }
        #region Removal Methods
        protected override void RemoveObjectResources(DataObject deleteTarget)
        {
            base.RemoveObjectResources(deleteTarget);
            // Runs after the base cleanup, so the embedded stream does not stay behind in the
            // serializer's sections once the object is deleted.
            RootSerializer.Sections.Remove(GetEmbeddedDataSectionID());
        }
        #endregion
			#endregion

			#region Special Implementations
			#endregion
			
		}
}
