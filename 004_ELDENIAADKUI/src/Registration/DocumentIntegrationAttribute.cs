/*
 * Records the decorated class in the registry. During Register it takes the class's assembly path,
 * made relative by RegistrationHelper, and its full type name, then creates a
 * DocumentManagementElement that pairs them with the package ID given to the constructor. Verify
 * accepts every target, and Unregister does nothing.
 */
using System;
using System.Reflection;

using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
    [AttributeUsage(AttributeTargets.Class, AllowMultiple=false)]
    public class DocumentIntegrationAttribute : Attribute, IRegisterable
    {
        private string m_PackageID;

        public DocumentIntegrationAttribute(string packageID)
        {
            m_PackageID = packageID;
        }

        /// <summary>
        /// Return the PackageID to be used for the dependency package.
        /// </summary>
        public string PackageID
        {
            get { return m_PackageID; }
        }

        bool IRegisterable.Verify(Registration.Registry registry, string applicationPackageID, 
            AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
            return true;
        }

        void IRegisterable.Register(Registration.Registry registry, string applicationPackageID, string revision, 
            AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
            // The cast relies on the provider being the decorated Type, which AttributeUsage
            // limits to classes; any other provider kind would throw InvalidCastException.
            Type t = (Type)customAttributeProvider;

            string implementationAssembly = RegistrationHelper.GetRelativeApplicationPath(t.Assembly.Location);
            string implementationClass = t.FullName;

            new DocumentManagementElement(registry, applicationPackageID, implementationAssembly, 
                implementationClass, m_PackageID, revision);
        }

        void IRegisterable.Unregister(Registration.Registry registry, string applicationPackageID, string revision, 
            AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
        }
    }
}
