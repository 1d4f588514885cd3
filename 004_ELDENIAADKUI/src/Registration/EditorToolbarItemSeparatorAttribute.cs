/*
 * Adds a separator to an editor toolbar when placed on an assembly, and several can be stacked.
 * Register writes one ToolbarItemElement carrying the fixed separator ID, the merge order as text,
 * the Separator item type, no item data and the context editor ID. The element goes to the target
 * package when one was given, otherwise to the package being registered.
 */
using System;
using System.Reflection;
using System.Windows.Forms;
using ELDENIA.ADK.UI.Macros;
using ELDENIA.ADK.UI.Commands;
using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
    #region EditorToolbarItemSeparatorAttribute Attribute
    /// <summary>
    /// EditorToolbarItemSeparator Attribute Class
    /// </summary>
    [AttributeUsage( AttributeTargets.Assembly, AllowMultiple=true )]
    public class EditorToolbarItemSeparatorAttribute : System.Attribute, IRegisterable
    {
        #region Private Members
        private const string SEPARATOR_ID = "-1";

        private int m_MergeOrder;
        /// <summary>
        /// Both constructors set this to Separator, and nothing else assigns it.
        /// </summary>
        private ToolbarItemType m_ItemType;
        private string m_TargetPackageID = null;
        private string m_ContextEditorID = null;
        #endregion

        #region Constructor
		public EditorToolbarItemSeparatorAttribute( string contextEditorID, int MergeOrder )
        {
			m_MergeOrder		= MergeOrder;
			m_ItemType			= ToolbarItemType.Separator;
			m_TargetPackageID	= null;
			m_ContextEditorID	= contextEditorID;
        }

		/// <summary>
		/// Supplying targetPackageID places the separator in another package's toolbar instead of
		/// the registering package's toolbar.
		/// </summary>
		public EditorToolbarItemSeparatorAttribute( string contextEditorID, int MergeOrder, string targetPackageID )
		{
			m_MergeOrder		= MergeOrder;
			m_ItemType			= ToolbarItemType.Separator;
			m_TargetPackageID	= targetPackageID;
			m_ContextEditorID	= contextEditorID;
		}
		#endregion

		#region IRegisterable Implementation
		bool IRegisterable.Verify( Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
			return true;
		}

		void IRegisterable.Register( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{						
			// A null target package falls back to applicationPackageID. The null is cast to
			// string[] so it binds to a string-array parameter of the constructor.
			new ToolbarItemElement( registry, ( m_TargetPackageID != null ? m_TargetPackageID : applicationPackageID ), SEPARATOR_ID, m_MergeOrder.ToString(), m_ItemType.ToString(), (string[])null, m_ContextEditorID, revision );
		}

		void IRegisterable.Unregister( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
		}
		#endregion
	}
	#endregion
}
