/*
 * Adds a separator to a main menu while the registry processes the attributes of a method.
 * Register writes one MainMenuItemElement of type Separator at the menu path, with the merge order
 * as text, and Verify accepts every use.
 */
using System;
using System.Reflection;
using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
	/// <summary>
	/// A separator in a main menu (e.g. "View") at a merge order, written beside the menu items that a
	/// service provider's methods register.
	/// </summary>
	[AttributeUsage(AttributeTargets.Method, AllowMultiple = true)]
	public class MenuItemSeparatorAttribute : System.Attribute, IRegisterable
	{
		/// <summary>
		/// Last segment of the separator's element path: with menuPath "View" the element path
		/// becomes "View/-1".
		/// </summary>
		private const string SEPARATOR_ID = "-1";

		private string m_MenuPath;
		private int m_MergeOrder;

		public MenuItemSeparatorAttribute(string menuPath, int mergeOrder)
		{
			m_MenuPath = menuPath;
			m_MergeOrder = mergeOrder;
		}

		bool IRegisterable.Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			return true;
		}

		void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			// AllowMultiple lets one method carry several separators, and each one is written by
			// its own Register call.
			new MainMenuItemElement(registry, applicationPackageID, m_MenuPath + "/" + SEPARATOR_ID, m_MergeOrder.ToString(), MenuItemType.Separator.ToString());
		}

		void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
		}
	}
}
