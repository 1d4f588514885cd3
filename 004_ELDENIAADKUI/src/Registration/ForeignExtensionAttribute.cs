/*
 * Class attribute, repeatable, that registers file extensions for document-management classes.
 * Verify accepts a class only if it derives from the DocumentManagementBase base class, found by
 * name, and otherwise logs an error and returns false. Register writes one extension entry. It
 * holds the assembly path relative to the application, the class's full name, the upper-cased
 * extension, the icon id and the display name.
 */
using System;
using System.Reflection;

using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
	[AttributeUsage( AttributeTargets.Class, AllowMultiple=true )]
	public class ForeignExtensionAttribute : Attribute, IRegisterable
	{
		#region Public Construction and Destruction

		public ForeignExtensionAttribute(string fileExtension, string name, string iconID )
		{
			m_FileExtension = fileExtension;
			// An empty icon id is turned into null, so it means the same as using the two-argument
			// constructor.
			m_Icon_ID		= (iconID == "") ? null : iconID;
			m_Name			= name;
		}

		public ForeignExtensionAttribute(string fileExtension, string name )
		{
			m_FileExtension = fileExtension;
			m_Icon_ID		= null;
			m_Name			= name;
		}

		#endregion

		#region Public Properties
		
		public string FileExtension
		{
			get { return m_FileExtension; }
		}

		public string IconID
		{
			get { return m_Icon_ID; }
		}
		
		public string Name
		{
			get { return m_Name; }
		}

		#endregion

		#region Public Implementation

		bool IRegisterable.Verify( Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
			// The cast relies on the attribute being placed only on classes.
			Type type = (Type)customAttributeProvider;

			if (ReflectionHelper.InheritsClass( type, DOCUMENT_MANAGEMENT_BASE_CLASS ) )
			{
				return true;
			}
			else
			{
				RegistrationHelper.LogErrorMessage( applicationPackageID, type.Assembly.Location, 
												"Registration of " + type.FullName + " class failed because it doesn't inherit from " + DOCUMENT_MANAGEMENT_BASE_CLASS + " base class.");

				return false;
			}
		}

		void IRegisterable.Register( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			Type type = (Type)customAttributeProvider;

			// The extension is stored upper-case; for example, ".txt" becomes ".TXT", while null
			// stays null.
			ForeignExtensionElement extensionElement   
				= new ForeignExtensionElement(registry, applicationPackageID, 
											RegistrationHelper.GetRelativeApplicationPath( type.Assembly.Location ),
											type.FullName,
											m_FileExtension != null ? m_FileExtension.ToUpper() : null,
											IconID,
											m_Name,
											revision);
		}

		void IRegisterable.Unregister( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{ }

		#endregion

		#region Data Members
			
		private string m_FileExtension;
		private string m_Icon_ID;
		private string m_Name;

		#endregion
		
		#region Constants

		/// <summary>
		/// Internal so that other registration code can check against the same base class name.
		/// </summary>
		internal const string DOCUMENT_MANAGEMENT_BASE_CLASS = "ELDENIA.ADK.UI.DocumentManagementBase";

		#endregion
	}
}
