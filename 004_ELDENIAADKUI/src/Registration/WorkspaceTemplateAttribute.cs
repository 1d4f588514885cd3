/*
 * Assembly attribute, allowed once per assembly, naming a workspace template resource and a name.
 * Verify always accepts. Register turns the declaring assembly's location into a path through
 * RegistrationHelper.GetRelativeApplicationPath. It then creates a WorkspaceTemplateElement with
 * that path, the resource, the name, the package ID and the revision. Unregister does nothing.
 */
using System;
using System.Reflection;
using System.Windows.Forms;

using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = false)]
    public class WorkspaceTemplateAttribute : Attribute, IRegisterable
    {
        private readonly string m_resouce;
        private readonly string m_name;

        public WorkspaceTemplateAttribute(string resource, string name)
        {
            m_resouce = resource;
            m_name = name;
        }

        public string Resource
        {
            get
            {
                return m_resouce;
            }
        }

        public string Name
        {
            get
            {
                return m_name;
            }
        }


        #region IRegisterable Members

        public bool Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
            return true;
        }

        public void Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
            // The cast relies on the provider being an Assembly, which AttributeUsage makes the
            // only allowed target.
            Assembly templateAssembly = (Assembly)customAttributeProvider;

            // The element receives this converted path, not the raw Location string.
            string assemblyPath = RegistrationHelper.GetRelativeApplicationPath(templateAssembly.Location);

            new WorkspaceTemplateElement(
                registry,
                applicationPackageID,
                assemblyPath,
                m_resouce,
                m_name,
                revision);                
        }

        public void Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
        }
        #endregion
    }
}
