using System;
using System.Reflection;
using ELDENIA.ADK;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
	/// <summary>
	/// Use ManagerDriver attribute to mark optional manager driver for a plugin
	/// </summary>
	[AttributeUsage(AttributeTargets.Class)]
	public class ManagerDriverAttribute : Attribute, IRegisterable
	{
		/// <summary>
		/// Stored as the element key in string form; the registry does not check it for uniqueness
		/// within the package.
		/// </summary>
		private int m_DriverIndex;

		#region Constructors

        /// <summary>
        /// Initializes a new instance of the ManagerDriverAttribute class
        /// </summary>        
        /// <param name="driverIndex">Manager driver index (shold be unique in the context of the package)</param>
        public ManagerDriverAttribute(int driverIndex)
        {
            m_DriverIndex = driverIndex;
        }

		#endregion

		#region Properties
        /// <summary>
        /// unique index of custom manager driver
        /// </summary>
        public int DriverIndex
        {
            get { return m_DriverIndex; }
        }

		#endregion

        #region IRegisterable Members

        /// <summary>
        /// Always accepts; no check is made that the attribute sits on a suitable type.
        /// </summary>
        bool IRegisterable.Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, System.Reflection.ICustomAttributeProvider customAttributeProvider)
        {
            return true;
        }

        void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, System.Reflection.ICustomAttributeProvider customAttributeProvider)
        {
            // The attribute is restricted to classes, so the provider is expected to be a Type
            // here.
            Type pluginType = (Type)customAttributeProvider;

            // Stored relative to the application path, so the registration stays valid if the
            // installation folder moves.
            string assemblyLocation = RegistrationHelper.GetRelativeApplicationPath(pluginType.Assembly.Location);
            string className = pluginType.FullName;
            // Constructing the element writes it into the registry; the instance itself is not
            // kept.
            new ManagerDriverElement(registry, applicationPackageID, m_DriverIndex.ToString(), className, assemblyLocation, revision);
        }

        /// <summary>
        /// Nothing is removed on unregistration; the driver entry stays in the registry.
        /// </summary>
        void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, System.Reflection.ICustomAttributeProvider customAttributeProvider)
        {
        }
        #endregion
    }
}
