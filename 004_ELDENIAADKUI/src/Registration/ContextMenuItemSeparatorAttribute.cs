/*
 * Assembly-level attribute that may be applied many times. Each use registers a separator
 * context-menu entry for every listed data class, with the given merge order. Verify accepts every
 * use, and Unregister does nothing.
 */
using System;
using System.Reflection;
using System.Windows.Forms;

using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
	[AttributeUsage( AttributeTargets.Assembly, AllowMultiple=true )]
	public class ContextMenuItemSeparatorAttribute : System.Attribute, IRegisterable
	{
		/// <summary>
		/// Passed in the slot where a real context-menu entry gives its main-menu item's full name.
		/// </summary>
		private const string SEPARATOR_ID = "-1";

		#region Public Construction and Destruction

		/// <summary>
		/// With zero data classes, Register creates nothing.
		/// </summary>
		public ContextMenuItemSeparatorAttribute(int MergeOrder, params string[] dataClasses )
		{
			m_MergeOrder		= MergeOrder;
			m_DataClasses		= dataClasses;
		}

		#endregion

		#region Public Implementation

		bool IRegisterable.Verify( Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider )
		{
			return true;
		}

		void IRegisterable.Register( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			foreach ( string dataClass in m_DataClasses )
			{			
				// One element per data class; for example, merge order 10 with classes "A" and "B"
				// gives two separator entries, each with merge order "10". The element is created
				// for its registration side effect, and the reference is discarded.
				new ContextMenuItemElement(registry, applicationPackageID,
					dataClass, 
					SEPARATOR_ID, 
					m_MergeOrder.ToString(), 
					MenuItemType.Separator.ToString(), 
					null, 
					null, 
					revision);			
			}
		}

		void IRegisterable.Unregister( Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{ }

		#endregion

		#region Data Members
			
		private int m_MergeOrder;
		private string[] m_DataClasses;

		#endregion
	}
}
