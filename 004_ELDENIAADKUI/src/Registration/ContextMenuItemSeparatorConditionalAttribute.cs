/*
 * Registers a conditional separator in the context menus of one or more data classes. Register
 * walks the data class names given to the constructor and writes one ContextMenuItemElement per
 * name. Each element carries the fixed separator ID, the merge order as text, the Separator item
 * type and the condition string. Verify accepts every target, and Unregister leaves the registry
 * unchanged.
 */
using System;
using System.Reflection;
using System.Windows.Forms;
using ELDENIA.ADK.UI.Macros;
using ELDENIA.ADK.UI.Commands;
using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
    #region ContextMenuItemSeparatorConditionalAttribute Attribute
    /// <summary>
    /// ContextMenuItemSeparatorConditionalAttribute Attribute Class
    /// </summary>
    [AttributeUsage( AttributeTargets.Assembly | AttributeTargets.Method , AllowMultiple=true )]
    public class ContextMenuItemSeparatorConditionalAttribute : System.Attribute, IRegisterable
    {
        #region Private Members
        /// <summary>
        /// Every separator this attribute writes uses this same ID.
        /// </summary>
        private const string SEPARATOR_ID = "-1";

        private int m_MergeOrder;
        private string m_Condition;
        private string[] m_DataClasses;
        #endregion

        #region Constructor
        /// <param name="MergeOrder">Relative position of this item.</param>        
        /// <param name="dataClasses">The datalcass the item will be added to.</param>        
        public ContextMenuItemSeparatorConditionalAttribute( int MergeOrder, string condition, params string[] dataClasses  )
        {
            m_MergeOrder = MergeOrder;
            m_Condition = condition;
            m_DataClasses = dataClasses;
        }
		#endregion

		#region IRegisterable Implementation
		bool IRegisterable.Verify( Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
			return true;
		}

		void IRegisterable.Register( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
            foreach( string dataclass in m_DataClasses )
            {
                // The merge order is passed as text, so 10 becomes "10".
                new ContextMenuItemElement( registry, applicationPackageID, dataclass, SEPARATOR_ID, m_MergeOrder.ToString(), MenuItemType.Separator.ToString(), m_Condition, null, revision );
            }
		}

		void IRegisterable.Unregister( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
		}
		#endregion
	}
	#endregion
}
