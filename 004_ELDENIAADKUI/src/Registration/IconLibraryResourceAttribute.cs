using System;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
    /// <summary>
    /// This attribute defines the assembly as containing icon resources. 
    /// Dlls containing icon resources must be marked as such so they can be registered later 
    /// and easily discovered when determining icons available for use in the application.
    /// That will limit the scope of assemblies you need to enumerate to load resource icons
    /// </summary>
    [AttributeUsage(AttributeTargets.Assembly)]
    public class IconLibraryResourceAttribute : Attribute, IRegisterable
	{
		#region Constructors

        public IconLibraryResourceAttribute()
        {
        }

        #endregion
        #region IRegisterable Members

        bool IRegisterable.Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, System.Reflection.ICustomAttributeProvider customAttributeProvider)
        {
            return true;
        }

        /// <summary>
        /// Applied only to assemblies, so the provider is cast to Assembly; the library is recorded
        /// by its location relative to the application.
        /// </summary>
        void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, System.Reflection.ICustomAttributeProvider customAttributeProvider)
        {
            System.Reflection.Assembly assembly = (System.Reflection.Assembly)customAttributeProvider;
            string assemblyLocation = RegistrationHelper.GetRelativeApplicationPath(assembly.Location);

            // Constructing the element registers it; the returned object is not used.
            new IconLibraryElement(registry, applicationPackageID, assemblyLocation, revision);
        }

        /// <summary>
        /// Unregistering leaves the icon library entry in the registry.
        /// </summary>
        void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, System.Reflection.ICustomAttributeProvider customAttributeProvider)
        {
        }
        #endregion
    }
}
