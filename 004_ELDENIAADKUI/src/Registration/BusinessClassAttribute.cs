/*
 * Marks a business class with the name of the data class it handles and takes part in registration
 * through IRegisterable. Verify accepts the class only when it inherits from the business class
 * base, and Register adds a data class entry for it to the registry. A class can carry several of
 * these attributes, and each one registers its own data class name.
 */
using System;
using System.Reflection;

using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
	[AttributeUsage(AttributeTargets.Class, AllowMultiple =  true)]
	public class BusinessClassAttribute: Attribute, IRegisterable
	{
		private const string BASE_CLASS = "ELDENIA.ADK.UI.BusinessClasses.BCBase";

		private string m_DataClassName;

		#region Constructors
		public BusinessClassAttribute(string dataClassName)
		{
			m_DataClassName = dataClassName;
		}

        public string DataClassName
        {
            get
            {
                return m_DataClassName;
            }
        }
		#endregion // Constructors

		#region IRegisterable Members

		bool IRegisterable.Verify(Registration.Registry registry, string applicationPackageID,  AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			// The cast requires the provider to be a Type; AttributeUsage limits this attribute to
			// classes.
			Type businessClassType = (Type) customAttributeProvider;

			// 1) check if class inherits from BC base
			if(ReflectionHelper.InheritsClass(businessClassType, BASE_CLASS))
			{
				return true;
			}
			else
			{
				// A failure is logged against the assembly location and returns false instead of
				// throwing.
				RegistrationHelper.LogErrorMessage(applicationPackageID, businessClassType.Assembly.Location, "Registration of " + businessClassType.FullName + " class failed because it doesn't inherit from ELDENIA.ADK.UI.BusinessClasses.BCBase base class.");
			    return false;
			}
		}


		void IRegisterable.Register(Registration.Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			Type businessClassType = (Type)customAttributeProvider;

            // The stored assembly path is relative to the application, not absolute.
            string relativePath = RegistrationHelper.GetRelativeApplicationPath(businessClassType.Assembly.Location);
            string businessClassTypeName = businessClassType.FullName;

			// Only the constructor call matters here; the new element is not used afterwards.
			DataClassElement dataClassElement = new DataClassElement(registry, applicationPackageID, m_DataClassName, businessClassTypeName, relativePath, revision);

		}

      	void IRegisterable.Unregister(Registration.Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
        }
		#endregion // IRegisterable Members
	}
}
