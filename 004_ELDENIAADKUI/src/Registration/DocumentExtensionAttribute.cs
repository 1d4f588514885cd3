/*
 * Declares a class attribute that links a file extension to a document-management class.
 * Registration first checks by name that the class derives from the document management base
 * class. It then writes a registry element with the extension, category, icon, name and details.
 * Several extensions may be attached to one class.
 */
using System;
using System.Reflection;
using ELDENIA.ADK.UI.Registration.Elements;
using System.Windows.Forms;
//////////////////////////////////////////////////////////////////////////////
// Description: Document Management Registration Attribute

namespace ELDENIA.ADK.UI.Registration
{
    //////////////////////////////////////////////////////////////////////////////
    // Description       :
    //
    // The document extension attribute enables you to associate primary and secondary extensions and 
    // the document management class with a file type. The attribute can be associated with 
    // package/plugin/assembly objects.
    //

    [AttributeUsage(AttributeTargets.Class, AllowMultiple = true)]
    public class DocumentExtensionAttribute : Attribute, IRegisterable
    {
        /// <summary>
        /// ReflectionHelper.InheritsClass compares against this full type name, so it must match
        /// the base class's full name exactly.
        /// </summary>
        internal const string DOCUMENT_MANAGEMENT_BASE_CLASS = "ELDENIA.ADK.UI.DocumentManagementBase";

        string m_FileExtension;
        DocumentExtensionCategory m_DocumentCategory;
        string m_Icon_ID;
        string m_Name;
        string m_Details;

        /// <summary>
        /// Four-argument form; Details stays null and is passed on as null at registration.
        /// </summary>
        public DocumentExtensionAttribute(string fileExtension, DocumentExtensionCategory documentCategory, string iconID, string name) :
            this(fileExtension, documentCategory, iconID, name, null)
        {
        }

        public DocumentExtensionAttribute(string fileExtension, DocumentExtensionCategory documentCategory, string iconID, string name, string details)
        {
            m_FileExtension = fileExtension;
            m_DocumentCategory = documentCategory;
            m_Icon_ID = iconID;
            m_Name = name;
            m_Details = details;
        }

        public string FileExtension { get { return m_FileExtension; } }
        public DocumentExtensionCategory DocumentCategory { get { return m_DocumentCategory; } }
        public string IconID { get { return m_Icon_ID; } }
        public string Name { get { return m_Name; } }
        public string Details { get { return m_Details; } }


        /// <summary>
        /// Returns true when the attributed class inherits the base class; otherwise logs an error
        /// naming the class and its assembly location, and returns false.
        /// </summary>
        bool IRegisterable.Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
            // The cast holds because AttributeUsage limits this attribute to classes, so the
            // provider is the attributed Type.
            Type type = (Type)customAttributeProvider;
            if(ReflectionHelper.InheritsClass(type, DOCUMENT_MANAGEMENT_BASE_CLASS))
                return true;

            RegistrationHelper.LogErrorMessage(applicationPackageID,  type.Assembly.Location, "Registration of " + type.FullName + " class failed because it doesn't inherit from " + DOCUMENT_MANAGEMENT_BASE_CLASS + " base class.");
            return false;
        }

        void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
            Type type = (Type)customAttributeProvider;
            // The element stores the assembly path relative to the application, not its absolute
            // location.
            string sAssemblyLocation = RegistrationHelper.GetRelativeApplicationPath(type.Assembly.Location);
            string sActionClass = type.FullName;

            // The extension is stored upper-cased, so ".txt" and ".TXT" register alike; a null
            // extension is passed on as null instead of throwing. The category is written as its
            // enum member name.
            new DocumentExtensionElement(registry, applicationPackageID, sAssemblyLocation, sActionClass, m_FileExtension != null ? m_FileExtension.ToUpper() :m_FileExtension, m_DocumentCategory.ToString(), IconID, m_Name, m_Details, revision);
        }

        /// <summary>
        /// Unregistering removes nothing for this attribute.
        /// </summary>
        void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
        }
    }
}
