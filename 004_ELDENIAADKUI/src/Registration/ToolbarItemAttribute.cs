/*
 * Assembly attribute, allowed more than once, describing a toolbar item: a reference, a merge
 * order, an item type, an optional target package and trigger strings. The four constructors cover
 * the combinations of item type and target package; when omitted, these default to PushButton and
 * null. Verify always accepts. Register passes every value to a ToolbarItemElement as text,
 * together with the package context constant and the revision. Unregister does nothing. The
 * IRegisterable members are implemented explicitly, so they can be called only through the
 * interface.
 */
using System;
using System.Reflection;
using System.Windows.Forms;

using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
    public class ToolbarItemAttribute : Attribute, IRegisterable
    {
        private string m_Reference;

        private int m_MergeOrder;

        private ToolbarItemType m_ItemType;

        private string m_TargetPackageID;

        /// <summary>
        /// Context ID passed to every toolbar element this attribute creates.
        /// </summary>
        public const string PACKAGE_CONTEXT_ID = "_PACKAGE";

        /// <summary>
        /// Because this is a params array, leaving out the triggers gives an empty array rather
        /// than null.
        /// </summary>
        private string[] m_triggers;
        
        public ToolbarItemAttribute(string menuItemReference, int mergeOrder, params string[] triggers)
        {
            m_Reference = menuItemReference;
            m_MergeOrder = mergeOrder;
            m_ItemType = ToolbarItemType.PushButton;
            // Null means the item belongs to the registering application's own package; Register
            // applies that fallback.
            m_TargetPackageID = null;
            m_triggers = triggers;
        }
        
        public ToolbarItemAttribute(string targetPackageID, string menuItemReference, int mergeOrder, params string[] triggers)
        {
            m_Reference = menuItemReference;
            m_MergeOrder = mergeOrder;
            m_ItemType = ToolbarItemType.PushButton;
            m_TargetPackageID = targetPackageID;
            m_triggers = triggers;
        }
        
        public ToolbarItemAttribute(string menuItemReference, int mergeOrder, ToolbarItemType buttonType, params string[] triggers)
        {
            m_Reference = menuItemReference;
            m_MergeOrder = mergeOrder;
            m_ItemType = buttonType;            
            m_TargetPackageID = null;            
            m_triggers = triggers;
        }

        public ToolbarItemAttribute(string targetPackageID, string menuItemReference, int mergeOrder, ToolbarItemType buttonType, params string[] triggers)
        {
            m_Reference = menuItemReference;
            m_MergeOrder = mergeOrder;
            m_ItemType = buttonType;            
            m_TargetPackageID = targetPackageID;
            m_triggers = triggers;
        }

        public string Reference
        {
            get
            {
                return m_Reference;
            }
        }

        public int MergeOrder
        {
            get
            {
                return m_MergeOrder;
            }
        }

        public ToolbarItemType ItemType
        {
            get
            {
                return m_ItemType;
            }
        }

        public string TargetPackageID
        {
            get
            {
                return m_TargetPackageID;
            }
        }

        public string[] Triggers
        {
            get
            {
                return m_triggers;
            }
        }

        #region IRegisterable Members
        /// <summary>
        /// No checks are made; every instance passes verification.
        /// </summary>
        bool IRegisterable.Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {            
            return true;
        }

        void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
            // The target package falls back to applicationPackageID when none was given. The merge
            // order and type become strings, for example 20 becomes "20" and PushButton becomes
            // "PushButton".
            new ToolbarItemElement(registry,
                                   m_TargetPackageID != null ? m_TargetPackageID : applicationPackageID,
                                   m_Reference,
                                   m_MergeOrder.ToString(),
                                   m_ItemType.ToString(),
                                   m_triggers,
                                   PACKAGE_CONTEXT_ID,
                                   revision);
        }

        /// <summary>
        /// Nothing is removed on unregistration.
        /// </summary>
        void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
        {
        }

        #endregion        
    }
}
