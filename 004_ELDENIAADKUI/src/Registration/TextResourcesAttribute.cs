using System;
using System.Reflection;
using ELDENIA.ADK.UI.Registration.Elements;
using System.Windows.Forms;

namespace ELDENIA.ADK.UI.Registration
{
    //////////////////////////////////////////////////////////////////////////////
    // Description       :
    //
    // The text resources attribute registers the table of text resources embedded
    // in the assembly that carries the attribute.

    [AttributeUsage(AttributeTargets.Assembly)]
    public class TextResourcesAttribute : Attribute, IRegisterable
    {
        // Table that holds the resource file content. Needs to be embeeded in the
        // the same assembly as the registration points to.
        string m_Table;
        //
        // Default ctor
        //
        public TextResourcesAttribute(string resourceTable)
        {
            // The table is looked up later in the assembly that carries the attribute, so it must
            // be embedded there.
            m_Table = resourceTable;
        }
        //
        // Gets the resource table name
        //
        public string ResourceTable
        {
            get { return m_Table; }
        }

        ///////////////////////////////////////////////////////
        // IRegisterable

        bool IRegisterable.Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
            // The table name is not checked. A missing resource only shows up when the table is
            // used.
            return true;
        }

        void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
            // The attribute is declared for assemblies only, so the provider is the assembly that
            // holds the table.
            string sAssembly = RegistrationHelper.GetRelativeApplicationPath(((Assembly)customAttributeProvider).Location);
            new TextResourceElement(registry, applicationPackageID, sAssembly, m_Table, revision);
        }

        void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
        }
    }
}
