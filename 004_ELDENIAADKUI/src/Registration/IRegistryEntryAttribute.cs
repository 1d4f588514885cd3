#region Imports

using System;
using System.Reflection;

#endregion // Imports

namespace ELDENIA.ADK.UI.Registration
{
	#region IRegisterable

	/// <summary>
	/// Defines an interface for all RegistryEntryAttributes to implement.  This is required
	/// for the RegistryEntryAttributes to actually accomplish their registry needs.
	/// </summary>
	public interface IRegisterable
    {
        /// <summary>
        /// Allows a package supporting an Extension Item to announce any problems it may experience
        /// w/respect to supporting the specified Extension Item.  This allows for greater flexibility
        /// and control in determining a semantic consistency.
        /// </summary>
        /// <param name="registry"></param>
        /// <param name="applicationPackageID"></param>
        /// <param name="customAttributeProviderType"></param>
        /// <param name="customAttributeProvider"></param>
        bool Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType,
            ICustomAttributeProvider customAttributeProvider);

        /// <summary>
        /// Called by the RegistryEntryManager when a RegistryEntryAttribute needs 
        /// to perform it's registration tasks.
		/// </summary>
		void Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType,
            ICustomAttributeProvider customAttributeProvider);

        /// <summary>
        /// Called by the RegistryEntryManager when a RegistryEntryAttribute needs 
        /// to perform it's unregistration tasks.
        /// </summary>
        void Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType,
            ICustomAttributeProvider customAttributeProvider);
	}

	#endregion // IRegisterable

	#region ICommonComponentCustomRegisterTool

	/// <summary>
	/// Describes an interface required by a custom component registration tool.
	/// </summary>
	public interface ICommonComponentCustomRegisterTool
	{
		/// <summary>
		/// Registers a common component (i.e., common RCOM extension)
		/// using a custom tool provided by the package for this purpose.
		/// </summary>
		/// <param name="fileName">File to register.</param>
		/// <returns>True if component has been registered successfully, false otherwise.</returns>
		bool RegisterComponent(string fileName);

		/// <summary>
		/// Unregisters a common component (i.e., common RCOM extension)
		/// using a custom tool provided by the package for this purpose.
		/// </summary>
		/// <param name="fileName">File to unregister.</param>
		/// <returns>True if component has been unregistered successfully, false otherwise.</returns>
		bool UnregisterComponent(string fileName);
	}

	#endregion // ICommonComponentCustomRegisterTool
}
