using ELDENIA.DataStore.Engine;

namespace ELDENIA.Arena3D.Design
{
    /// <summary>
    /// Represents a Library container for resource file objects.
    /// </summary>
    public class LibraryFolder : DSBase
    {
		/// <summary>
		/// Class identifier used both to build the property table and as the ClassID.
		/// </summary>
		public const string IdPrefix = "56";
		private static readonly TypePropertiesArray m_TypeProperties;

		public static TypePropertiesArray TypePropertiesInfo
		{
			get
			{
				return m_TypeProperties;
			}
		}

		static LibraryFolder()
		{
			m_TypeProperties = GetTypeProperties(typeof(LibraryFolder), IdPrefix);
		}

		protected override TypePropertiesArray TypeProperties
		{
			get
			{
				return m_TypeProperties;
			}
		}

		protected override string ClassID
		{
			get
			{
				return IdPrefix;
			}
		}

		/// <summary>
		/// The name of the folder where resource files will be stored.
		/// </summary>
		[ELDENIA.DataStore.Engine.Uniqueness(ELDENIA.DataStore.Engine.Scope.Module)]
		[DataProperty(3)]
		public override string Name
		{
		    get
		    {
				// Name lives in slot 3 of this type's table. It must be unique within the module.
				return (string)((object[])this.Properties)[3];
		    }
			set
			{
				this.SetProperty(3, value);
			}
		}
      
        /// <summary>
        ///  Gets the Resources property.
        /// </summary>
        [ObjectProperty(4)]
        public LibraryFolderResources Resources
        {
            get
            {
                // Slot 4 holds the owned resources collection that the uniqueness check below
                // targets.
                return (LibraryFolderResources)((object[])this.Properties)[4];
            }
        }  

        /// <summary>
		/// Test Name to see if it is unique when set as a scoped property.
		/// </summary>
		/// <param name="val">New Name</param>
		/// <returns>true if unique, false otherwise.</returns>
		public bool IsResourceDependencyNameUnique(ResourceDependency target, string val)
		{
			// Checks val against the "Name" values of the objects owned through slot 4, using
			// ResourceDependency's property table. Slot 4 and the Resources property must stay in
			// step.
			return this.IsOwnedObjectPropertyUnique(target, ELDENIA.Arena3D.Design.ResourceDependency.TypePropertiesInfo, 4, "Name", val);
		}
	}
}
