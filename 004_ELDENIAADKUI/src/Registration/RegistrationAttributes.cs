using System;
using System.Collections.Generic;
using System.Reflection;
using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
    //////////////////////////////////////////////////////////////////////////////
    // Description       :
    //
    // The package attribute allows the registration of dependency on another ADK UI 
    // package, so that if the package is not installed the registration will fail. If 
    // the version is specified (non zero digit value) it checks if the installed package
    // is compatible with the version specified. The attribute can be associated with 
    // package/plugin/component/assembly objects.


    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
    public class PackageDependencyAttribute : Attribute, IRegisterable
    {
        /// <summary>
        /// Both fields are set once in the constructor and never change afterwards.
        /// </summary>
        string m_PackageID;
        VersionNumber m_Version;

        public PackageDependencyAttribute(string packageID, string version)
        {
            m_PackageID = packageID;
            m_Version = new VersionNumber(version);
        }
        //
        // The package dependency ID (which maps to packageID.xml)
        //
        public string PackageID
        {
            get { return m_PackageID; }
        }
        //
        // The package dependency version. If 0 then version isnt checked for compatibility
        //
        public VersionNumber Version
        {
            get { return m_Version; }
        }
        ///////////////////////////////////////////////////////
        // IRegisterable

        bool IRegisterable.Verify(Registry registry, string packageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
            bool bDepFound;
            // The attribute is declared for assemblies only, so the provider is always an Assembly
            // here.
            Assembly oAssembly = (Assembly)customAttributeProvider;

            // The installed version of the required package is looked up in the registry, not the
            // version this package declares.
            VersionNumber oDependencyVersion = PackageElement.CurrentVersion(registry, m_PackageID);

            // A version with no valid digit means the required package is not in the registry at
            // all.
            if(oDependencyVersion.ValidDigit == (int)VersionDigit.None)
            {
                RegistrationHelper.LogErrorMessage(packageID,  oAssembly.Location, "Registration of '" + packageID + "' package failed because required package '" + m_PackageID + "' wasn't installed.");
                bDepFound = false;
            }
            else
            {
                // A declared version of "0" has no valid digit, so any installed version is
                // accepted. Otherwise the declared version decides compatibility with the
                // installed one.
                bDepFound = (m_Version.ValidDigit == (int)VersionDigit.None) ? true : m_Version.IsCompatible(oDependencyVersion);
                if(!bDepFound)
                    RegistrationHelper.LogErrorMessage(packageID, oAssembly.Location, "Registration of '" + packageID + "' package failed because required package '" + m_PackageID + "' is version incompatible [required version='" + m_Version.ToString() + "',available version='" + oDependencyVersion.ToString() + "'].");
            }

            // Returning false makes registration of this package fail.
            return bDepFound;
        }

        void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
            // The stored version is the text form of the parsed version, not the raw constructor
            // argument.
            new PackageDependencyElement(registry, applicationPackageID, m_PackageID, m_Version.ToString());
        }

        void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
            // Unregistering removes the whole package element of the application package, not only
            // this dependency entry.
            PackageElement oPackageElement = new PackageElement(registry, applicationPackageID);
            oPackageElement.Remove();
        }
    }

    //////////////////////////////////////////////////////////////////////////////
    // Description       :
    //
    // The package integration dependency attribute makes the registration of a package
    // integration assembly fail if the required package is not installed or, when a 
    // version is specified, if the installed package is not compatible with it.

    [AttributeUsage(AttributeTargets.Assembly)]
    public class PackageIntegrationDependencyAttribute : Attribute, IRegisterable
    {
        string m_PackageID;
        VersionNumber m_Version;

        public PackageIntegrationDependencyAttribute(string packageID, string version)
        {
            m_PackageID = packageID;
            m_Version = new VersionNumber(version);
        }
        //
        // The required package ID
        //
        public string PackageID
        {
            get { return m_PackageID; }
        }
        //
        // The required package version. If 0 then version isnt checked for compatibility
        //
        public VersionNumber Version
        {
            get { return m_Version; }
        }
        ///////////////////////////////////////////////////////
        // IRegisterable

        bool IRegisterable.Verify(Registry registry, string packageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
            bool bDepFound;
            // The attribute is declared for assemblies only, so the provider is always an Assembly
            // here.
            Assembly oAssembly = (Assembly)customAttributeProvider;

            VersionNumber oDependencyVersion = PackageElement.CurrentVersion(registry, m_PackageID);

            if(oDependencyVersion.ValidDigit == (int)VersionDigit.None)
            {
                // The message names the integration assembly by its path relative to the
                // application folder.
                RegistrationHelper.LogErrorMessage(packageID, oAssembly.Location, "Registration of package integration assembly '" + RegistrationHelper.GetRelativeApplicationPath(oAssembly.Location) + "' from '" + packageID + "' package failed because it requires '" + m_PackageID + "' package(version=" + m_Version + ") to be installed.");
                bDepFound = false;
            }
            else
            {
                // A declared version of "0" accepts any installed version, as in
                // PackageDependencyAttribute.
                bDepFound = (m_Version.ValidDigit == (int)VersionDigit.None) ? true : m_Version.IsCompatible(oDependencyVersion);
                if(!bDepFound)
                    RegistrationHelper.LogErrorMessage(packageID, oAssembly.Location, "Registration of package integration assembly '" + RegistrationHelper.GetRelativeApplicationPath(oAssembly.Location) + "' from '" + packageID + "' package failed because it requires '" + m_Version + "' version of '" + m_PackageID + "' package to be installed. Currently installed '" + m_PackageID + "' package is version '" + oDependencyVersion + "'.");
            }

            return bDepFound;
        }

        /// <summary>
        /// This attribute only gates registration in Verify. It writes nothing to the registry and
        /// removes nothing.
        /// </summary>
        void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
        }

        void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
        }
    }
}
