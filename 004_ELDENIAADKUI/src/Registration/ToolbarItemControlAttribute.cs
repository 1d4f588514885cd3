using System;
using System.Reflection;
using System.Windows.Forms;
using ELDENIA.ADK.UI.Registration.Elements;



//////////////////////////////////////////////////////////////////////////////
// Description       : Menu Related Registration Attribute

namespace ELDENIA.ADK.UI.Registration
{
    //////////////////////////////////////////////////////////////////////////////
    // Description       :
    //
    // The toolbar item attribute enables you to create toolbar items to be added
    // to the Adaptive application toolbar. The toolbar item attribute can be associated
    // with a control element. The AdaptiveToolStrip drives the merging of the toolbars. 
    //

    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
    public class ToolbarItemControlAttribute : Attribute, IRegisterable
    {
        string m_Assembly;
        string m_Class;
        int m_MergeOrder;
        ToolbarItemType m_ItemType;
        string m_TargetPackageID;

        public ToolbarItemControlAttribute(int MergeOrder, Type controlType)
        {
            // The control type is resolved when the attribute is constructed, so only its relative
            // assembly path and full name are kept.
            m_Assembly = RegistrationHelper.GetRelativeApplicationPath(controlType.Assembly.Location);
            m_Class = controlType.FullName;
            m_MergeOrder = MergeOrder;
            m_ItemType = ToolbarItemType.Control;
            // The target package is always null here, so Register always files the item under the
            // registering package.
            m_TargetPackageID = null;
        }

        ///////////////////////////////////////////////////////
        // IRegisterable

        bool IRegisterable.Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
            // No checks are made. Any control type is accepted.
            return true;
        }

        void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
            // Create the ToolbarItemElement corresponding to this attribute, passing in data about the class and assembly that are relative path
            // dll should be in the applications dll directory.
            new ToolbarItemElement(registry, m_TargetPackageID != null ? m_TargetPackageID : applicationPackageID, m_Assembly, m_Class, m_MergeOrder.ToString(), m_ItemType.ToString(), "_PACKAGE", revision);
        }

        void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
        }
    }
}
