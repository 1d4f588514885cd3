/*
 * Declares a class attribute that registers the attributed class as an ordered post rule of a
 * state. Verify accepts only classes deriving from StateRuleBase, checked by full type name.
 * Register then writes an element holding the state ID, order, relative assembly path, type name
 * and revision.
 */
using System;
using System.Reflection;
using ELDENIA.ADK.UI.Registration.Elements;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI;
using System.Windows.Forms;

// Description: State Registration attributes

namespace ELDENIA.ADK.UI.Registration
{
    //////////////////////////////////////////////////////////////////////////////
    // Description       :
    // This attribute enables you to specify a post rule for an adaptive application
    // state. It is associated with a class that inherits StateRuleBase.

    [AttributeUsage(AttributeTargets.Class)]
    public class StatePostRuleAttribute : Attribute, IRegisterable
    {
        /// <summary>
        /// Compared by name through ReflectionHelper.InheritsClass, so it must equal the base
        /// class's full name exactly.
        /// </summary>
        private const string BASE_CLASS = "ELDENIA.ADK.UI.States.StateRuleBase";

        int m_Order;
        string m_StateID;

        public StatePostRuleAttribute(string stateID, int order)
        {
            m_StateID = stateID;
            m_Order = order;
        }

        public int Order
        {
            get { return m_Order; }
        }

        public string StateID
        {
            get { return m_StateID; }
        }

        /// <summary>
        /// When the base class check fails, logs an error naming the class and its assembly
        /// location, and returns false.
        /// </summary>
        bool IRegisterable.Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
            Type type = (Type)customAttributeProvider;
            if(ReflectionHelper.InheritsClass(type, BASE_CLASS))
                return true;
            RegistrationHelper.LogErrorMessage(applicationPackageID,  type.Assembly.Location, "Registration of " + type.FullName + " class failed because it doesn't inherit from " + BASE_CLASS + " base class.");
            return false;
        }

        void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
            // The cast holds because AttributeUsage restricts this attribute to classes.
            Type type = (Type)customAttributeProvider;
            string sAssembly = RegistrationHelper.GetRelativeApplicationPath(type.Assembly.Location);
            string sTypeName = type.FullName;

            // The order is stored as its decimal string, so 10 becomes "10".
            new StatePostRuleElement(registry, applicationPackageID, m_StateID, m_Order.ToString(), sAssembly, sTypeName, revision);
        }

        /// <summary>
        /// Unregistering removes nothing from the registry for this attribute.
        /// </summary>
        void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
        }
    }
}
