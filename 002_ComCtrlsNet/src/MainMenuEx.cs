using System.ComponentModel;
using ComCtrlsNet.MenuCollections;

namespace ComCtrlsNet
{
	/// <summary>
	/// The main menu of a form as a tree of MenuItemEx commands; its top-level items have no parent
	/// command and this menu as their parent control.
	/// </summary>
	public class MainMenuEx : Component
	{
		private MenuCommandCollection _menuItems;

		public MainMenuEx()
		{
			_menuItems = new MenuCommandCollection();
			_menuItems.OwnerControl = this;
		}

		public MenuCommandCollection MenuItems
		{
			get { return _menuItems; }
		}
	}
}
