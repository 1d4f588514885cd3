/*
 * Assembly-level attribute that links a help topic to a target context and type name, and takes
 * part in registration through IRegisterable. Verify rejects tool-window targets and logs an error
 * that names the assembly's location. Register adds a HelpTopicElement to the registry only when a
 * topic is given. Unregister does nothing.
 */
using System;
using System.Windows.Forms;
using System.Reflection;

using ELDENIA.ADK.UI.ADKHelp;
using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple =true)]
    public class HelpTopicAttribute : Attribute, IRegisterable
    {
        private readonly string m_helpTopic;
        private readonly HelpTopicContextType m_target;
        private readonly string m_targetID;

        public HelpTopicAttribute(HelpTopicContextType target, Type targetType, string helpTopic)
        {
            m_helpTopic = helpTopic;
            m_target = target;
            // Only the simple type name is kept, without its namespace, so two types with the same
            // name in different namespaces give the same ID. A null targetType throws here.
            m_targetID = targetType.Name;            
        }

        public string HelpTopic
        {
            get
            {
                return m_helpTopic;
            }
        }


        public HelpTopicContextType Target
        {
            get
            {
                return m_target;
            }
        }


        public string TargetID
        {
            get
            {
                return m_targetID;
            }
        }
        #region IRegisterable Members

        public bool Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
            // This is the only case that fails verification; every other target passes.
            if (Target == HelpTopicContextType.ToolWindow)
            {
                // The cast relies on the provider being an Assembly, which AttributeUsage makes
                // the only allowed target.
                Assembly thisAssembly = (Assembly)customAttributeProvider;
                RegistrationHelper.LogErrorMessage(applicationPackageID, thisAssembly.Location, "Cannot register help topic '" + m_helpTopic + "' for tool window '" + m_targetID + "' using HelpTopicAttribute. Use ToolWndAttribute or ToolWndIncludeAttribute registration attributes instead to associate a help topic with tool window.");
                return false;
            }
            return true;
        }

        public void Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
            // A null or empty topic skips registration without any error, though Verify has
            // already passed.
            if (!String.IsNullOrEmpty(m_helpTopic))
            {                
                // The new element is not kept; only its construction with the registry is used
                // here.
                new HelpTopicElement(Target, TargetID, m_helpTopic, registry);
            }
        }

        public void Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {            
        }
        #endregion
    }
}
