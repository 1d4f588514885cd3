using System;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using ComCtrlsNet;
using ELDENIA.ADK.UI.Commands;
using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.Services
{
	/// <summary>
	/// The menu service: builds the main menu of the shell window from the mainMenu nodes of the
	/// registered packages (items ordered by mergeOrder), decides each item's enabled, visible and
	/// checked state from its condition expressions when its menu opens, and runs the item's
	/// action (a method of a service provider) when it is clicked.
	/// </summary>
	[ServiceProvider(ServiceStartup.Auto, new string[] { "CRegistryServiceProvider" })]
	public class MenuServiceProvider : IDisposable
	{
		private static MenuServiceProvider m_instance;
		private ExpressionChecker m_checker = new MenuExpressionChecker();
		private TextExpressionChecker m_textChecker;
		private ToolBar m_toolBar;

		/// <summary>
		/// Raised with the item before the action of a clicked menu item runs.
		/// </summary>
		public event Action<IMenuItem> MenuItemClicked;

		public MenuServiceProvider()
		{
			m_instance = this;
			m_textChecker = new MenuTextExpressionChecker(m_checker);
			ShellForm shell = CServiceManager.Instance.Parent as ShellForm;
			if (shell != null)
			{
				BuildMainMenu(shell.MainMenu.MenuItems);
				BuildToolbar(shell.ToolBar);
			}
		}

		public static MenuServiceProvider Instance
		{
			get { return m_instance; }
		}

		/// <summary>
		/// Fills items with the menu items that the packages' mainMenu nodes declare.
		/// </summary>
		public void BuildMainMenu(Menu.MenuItemCollection items)
		{
			CRegistryServiceProvider rsp = (CRegistryServiceProvider)CServiceManager.Instance.Services[typeof(CRegistryServiceProvider)];
			foreach (CRegistryNode menu in rsp.SelectNodes("//applicationPackages/package/mainMenu"))
				AddItems(items, menu);
			// The File menu items of the document managements ([MenuItemDocumentManagementMethod]).
			foreach (CRegistryNode menu in rsp.SelectNodes("//applicationPackages/package/documentManagement/documentManager/menuItems"))
				AddItems(items, menu);
			// The top-level items open in no parent menu, so their state is set here (the shared
			// "#virtual#" parent of the context menu items is registered with visibility "False").
			foreach (MenuItem item in items)
				UpdateItemState(item);
		}

		/// <summary>
		/// Fills the toolbar with a button for each toolbar item the packages register for the
		/// application ([ToolbarItem], by order): it names a main menu item by its full path, whose
		/// label, status bar text and action it takes; "-1" is a separator. The buttons' state, and
		/// the tool tip of an item with a tool tip expression, follow the item's expressions whenever
		/// the application is idle.
		/// </summary>
		public void BuildToolbar(ToolBar toolBar)
		{
			CRegistryServiceProvider rsp = (CRegistryServiceProvider)CServiceManager.Instance.Services[typeof(CRegistryServiceProvider)];
			List<CRegistryNode> nodes = new List<CRegistryNode>(rsp.SelectNodes("//applicationPackages/package/toolbar[@contextID='" + ToolbarItemAttribute.PACKAGE_CONTEXT_ID + "']/toolbarItem[@reference]"));
			foreach (CRegistryNode node in System.Linq.Enumerable.OrderBy(nodes, n => Convert.ToInt32(n.Attributes["order"])))
			{
				ToolBarButton button = new ToolBarButton();
				if (node.Attributes["reference"] == "-1")
					button.Style = ToolBarButtonStyle.Separator;
				else
				{
					CRegistryNode itemNode = rsp.SelectSingleNode("//applicationPackages/package/mainMenu/menuItem[@id='" + node.Attributes["reference"].Replace("/", "']/menuItem[@id='") + "']");
					if (itemNode == null)
						continue;
					string label = itemNode.Attributes["defaultLabel"];
					button.Text = (label != null ? label : itemNode.Attributes["id"]).Replace("&", "");
					button.ToolTipText = itemNode.Attributes["statusBarText"] != null ? itemNode.Attributes["statusBarText"] : button.Text;
					button.Tag = itemNode;
					if (node.Attributes["itemType"] == ToolbarItemType.ToggleButton.ToString())
						button.Style = ToolBarButtonStyle.ToggleButton;
				}
				toolBar.Buttons.Add(button);
			}
			toolBar.ButtonClick += new ToolBarButtonClickEventHandler(ToolBar_ButtonClick);
			m_toolBar = toolBar;
			Application.Idle += new EventHandler(UpdateToolbar);
		}

		private void UpdateToolbar(object sender, EventArgs e)
		{
			foreach (ToolBarButton button in m_toolBar.Buttons)
			{
				CRegistryNode node = button.Tag as CRegistryNode;
				if (node == null)
					continue;
				button.Visible = m_checker.EvaluateExpression(node.Attributes["visibilityState"], true, true);
				button.Enabled = m_checker.EvaluateExpression(node.Attributes["enableState"], true, true);
				button.Pushed = m_checker.EvaluateExpression(node.Attributes["checkState"], false, true);
				string[] toolTip = m_textChecker.EvaluateText(node.Attributes["toolTipExpression"], true, true);
				if (toolTip != null && toolTip.Length > 0)
					button.ToolTipText = string.Join(" ", toolTip);
			}
		}

		private void ToolBar_ButtonClick(object sender, ToolBarButtonClickEventArgs e)
		{
			if (e.Button.Tag is CRegistryNode)
				RunAction((CRegistryNode)e.Button.Tag, e.Button, e);
		}

		private void AddItems(Menu.MenuItemCollection items, CRegistryNode parent)
		{
			// Each new item goes in by its merge order (below); items of the same order, and those
			// without one, keep their registration order.
			foreach (CRegistryNode node in parent.SelectNodes("menuItem"))
			{
				string id = node.Attributes["id"];
				MenuItem item = null;
				// Items of the same id from several packages merge into one.
				foreach (MenuItem existing in items)
					if (existing.Tag is CRegistryNode && ((CRegistryNode)existing.Tag).Attributes["id"] == id && existing.MenuItems.Count > 0)
						item = existing;
				if (item == null)
				{
					string label = node.Attributes["defaultLabel"];
					item = new ShellMenuItem(id == "-1" ? "-" : (label != null ? label : id));
					item.Tag = node;
					if (node.Attributes["shortcut"] != null)
						item.Shortcut = (Shortcut)Enum.Parse(typeof(Shortcut), node.Attributes["shortcut"]);
					item.Click += new EventHandler(MenuItem_Click);
					item.Popup += new EventHandler(MenuItem_Popup);
					item.Select += new EventHandler(MenuItem_Select);
					// Before the first item of a higher merge order (a document management's File/New
					// goes before the shell's File/Exit).
					int index = items.Count;
					while (index > 0 && items[index - 1].Tag is CRegistryNode && MergeOrder((CRegistryNode)items[index - 1].Tag) > MergeOrder(node))
						index--;
					items.Add(index, item);
				}
				AddItems(item.MenuItems, node);
			}
		}

		/// <summary>
		/// The item's merge order; a submenu made for its items (File/New), below a top-level item,
		/// has the least of theirs.
		/// </summary>
		private static int MergeOrder(CRegistryNode node)
		{
			string order = node.Attributes["mergeOrder"];
			int least = int.MaxValue;
			if (order == null && node.ParentNode.Attributes["id"] != null)
				foreach (CRegistryNode child in node.SelectNodes("menuItem"))
					least = Math.Min(least, MergeOrder(child));
			return order == null ? least : Convert.ToInt32(order);
		}

		/// <summary>
		/// Sets the state of the items of an opening menu from their expressions.
		/// </summary>
		private void MenuItem_Popup(object sender, EventArgs e)
		{
			foreach (MenuItem item in ((MenuItem)sender).MenuItems)
				UpdateItemState(item);
		}

		/// <summary>
		/// Shows the status bar text of the item the user moves to.
		/// </summary>
		private void MenuItem_Select(object sender, EventArgs e)
		{
			ShellForm shell = CServiceManager.Instance.Parent as ShellForm;
			string text = ((CRegistryNode)((MenuItem)sender).Tag).Attributes["statusBarText"];
			if (shell != null)
				shell.StatusText = text != null ? text : "";
		}

		public void UpdateItemState(MenuItem item)
		{
			CRegistryNode node = item.Tag as CRegistryNode;
			if (node == null)
				return;
			item.Visible = m_checker.EvaluateExpression(node.Attributes["visibilityState"], true, true);
			item.Enabled = m_checker.EvaluateExpression(node.Attributes["enableState"], true, true);
			item.Checked = m_checker.EvaluateExpression(node.Attributes["checkState"], false, true);
		}

		/// <summary>
		/// Runs the action of a clicked item: the actionMember method, (object sender, EventArgs e),
		/// of the service provider named by actionClass.
		/// </summary>
		private void MenuItem_Click(object sender, EventArgs e)
		{
			if (MenuItemClicked != null)
				MenuItemClicked((IMenuItem)sender);
			RunAction((CRegistryNode)(sender is MenuItem ? ((MenuItem)sender).Tag : ((ToolStripItem)sender).Tag), sender, e);
		}

		/// <summary>
		/// The document managements made for their menu items, one of each class.
		/// </summary>
		private static Dictionary<string, object> m_managements = new Dictionary<string, object>();

		/// <summary>
		/// Runs the action of a menu item node, as the item or button sender: a method of a service
		/// provider, or of the document management class whose menu item it is.
		/// </summary>
		private static void RunAction(CRegistryNode node, object sender, EventArgs e)
		{
			string actionClass = node.Attributes["actionClass"];
			object service;
			if (actionClass == null)
				return;
			if (node.Attributes["actionType"] == "DocumentManagement")
			{
				if (!m_managements.TryGetValue(actionClass, out service))
				{
					CRegistryNode manager = node;
					while (manager.Attributes["assembly"] == null)
						manager = manager.ParentNode;
					service = m_managements[actionClass] = Activator.CreateInstance(ReflectionHelper.GetTypeFromAssembly(manager.Attributes["assembly"], DocumentExtensionAttribute.DOCUMENT_MANAGEMENT_BASE_CLASS, actionClass));
				}
			}
			else if (node.Attributes["actionType"] != "ServiceProvider")
				return;
			else
			{
				IServiceWrapper wrapper = CServiceManager.Instance.ServiceWrappers[actionClass];
				if (!wrapper.IsStarted)
					wrapper.StartService();
				service = wrapper.Service;
			}
			MethodInfo method = service.GetType().GetMethod(node.Attributes["actionMember"], new Type[] { typeof(object), typeof(EventArgs) });
			try
			{
				method.Invoke(service, new object[] { sender, e });
			}
			catch (TargetInvocationException ex)
			{
				throw ex.InnerException;
			}
		}

		/// <summary>
		/// Builds the context menu of a data class from its contextMenu node: its menuItem children,
		/// by order, name main menu items by their full path (reference) or are separators ("-1");
		/// items show and enable by the expressions of the main menu item and run its action.
		/// </summary>
		public static ContextMenuStrip ContextMenuFromRegistryNode(CRegistryNode contextMenuNode)
		{
			if (contextMenuNode == null)
				return null;
			ExpressionChecker checker = m_instance != null ? m_instance.m_checker : new MenuExpressionChecker();
			ContextMenuStrip menu = new ContextMenuStrip();
			List<CRegistryNode> nodes = new List<CRegistryNode>(contextMenuNode.SelectNodes("menuItem"));
			foreach (CRegistryNode node in System.Linq.Enumerable.OrderBy(nodes, n => Convert.ToInt32(n.Attributes["order"])))
			{
				string reference = node.Attributes["reference"];
				if (reference == "-1")
				{
					ToolStripSeparator separator = new ToolStripSeparator();
					separator.Available = checker.EvaluateExpression(node.Attributes["visibilityState"], true, true);
					menu.Items.Add(separator);
					continue;
				}
				string path = "mainMenu/menuItem[@id='" + reference.Replace("/", "']/menuItem[@id='") + "']";
				// The item is looked up in the package of the context menu first, then in all packages.
				CRegistryNode itemNode = contextMenuNode.ParentNode.ParentNode.SelectSingleNode(path);
				if (itemNode == null)
					itemNode = ((CRegistryServiceProvider)CServiceManager.Instance.Services[typeof(CRegistryServiceProvider)]).SelectSingleNode("//applicationPackages/package/" + path);
				if (itemNode == null)
					continue;
				string label = itemNode.Attributes["defaultLabel"];
				ShellToolStripItem item = new ShellToolStripItem(label != null ? label : itemNode.Attributes["id"]);
				item.Tag = itemNode;
				item.Available = checker.EvaluateExpression(node.Attributes["visibilityState"], true, true)
					&& checker.EvaluateExpression(itemNode.Attributes["visibilityState"], true, true);
				item.Enabled = checker.EvaluateExpression(itemNode.Attributes["enableState"], true, true);
				item.Checked = checker.EvaluateExpression(itemNode.Attributes["checkState"], false, true);
				if (m_instance != null)
					item.Click += new EventHandler(m_instance.MenuItem_Click);
				menu.Items.Add(item);
			}
			return menu;
		}

		public void Dispose()
		{
			Application.Idle -= new EventHandler(UpdateToolbar);
			m_instance = null;
		}

		/// <summary>
		/// Menu items as IMenuItem (text, enabled, visible, click) for MenuItemClicked.
		/// </summary>
		private class ShellMenuItem : MenuItem, IMenuItem
		{
			public ShellMenuItem(string text) : base(text) { }

			/// <summary>
			/// Mono shows the menu bar of a maximized MDI child as clones of the items: a clone keeps
			/// the item's node (MenuItem.CloneMenu copies no Tag).
			/// </summary>
			public override MenuItem CloneMenu()
			{
				ShellMenuItem item = new ShellMenuItem(Text);
				item.CloneMenu(this);
				item.Tag = Tag;
				return item;
			}
		}

		private class ShellToolStripItem : ToolStripMenuItem, IMenuItem
		{
			public ShellToolStripItem(string text) : base(text) { }
		}

		/// <summary>
		/// Tool tip texts of the items, by the same term values as their conditions.
		/// </summary>
		private class MenuTextExpressionChecker : TextExpressionChecker
		{
			public MenuTextExpressionChecker(ExpressionChecker checker)
			{
				_expressionEval = checker;
			}
		}

		/// <summary>
		/// Gives the terms of menu expressions their values: "SERVICE.Name.Member" is the member
		/// (property, field or parameterless method) of the running service Name, "COMMAND.name.Specified" whether the
		/// switch /name is on the command line, "STATE.Name[.Member...]" the current state Name of the
		/// state service (its Value unless members follow), "TOOLWINDOW.Name.Member..." the member of
		/// the tool window Name, "MANAGEMENT.Name.Member..." the member of the document management Name
		/// of the open document and "RESOURCE.Key" (RESOURCE."Key" for a key with dots) the text Key of
		/// the packages' text resources. A
		/// state, window or management that is not there gives the expression its default value.
		/// </summary>
		private class MenuExpressionChecker : ExpressionChecker
		{
			protected override object EvaluateStateValue(string stateName, bool evaluate)
			{
				object res = base.EvaluateStateValue(stateName, evaluate);
				if (!evaluate)
					return res;
				string[] prop = stateName.Split('.');
				object service = CServiceManager.Instance.ServiceWrappers["CStateServiceProvider"].Service;
				object state = service.GetType().GetMethod("GetState", new Type[] { typeof(string) }).Invoke(service, new object[] { prop[1] });
				return MemberValue(state, prop.Length > 2 ? prop : new string[] { prop[0], prop[1], "Value" }, 2);
			}

			protected override object EvaluateToolWindowValue(string toolWinName, bool evaluate)
			{
				object res = base.EvaluateToolWindowValue(toolWinName, evaluate);
				if (!evaluate)
					return res;
				string[] prop = toolWinName.Split('.');
				object service = CServiceManager.Instance.ServiceWrappers["ToolWindowsServiceProvider"].Service;
				return MemberValue(((System.Collections.IDictionary)MemberValue(service, new string[] { "ToolWindows" }, 0))[prop[1]], prop, 2);
			}

			protected override object EvaluateManagementValue(string managementName, bool evaluate)
			{
				object res = base.EvaluateManagementValue(managementName, evaluate);
				if (!evaluate)
					return res;
				string[] prop = managementName.Split('.');
				object service = CServiceManager.Instance.ServiceWrappers["CDataAccessServiceProvider"].Service;
				object management = MemberValue(service, new string[] { "DocumentPort", "DocumentManagement" }, 0);
				return MemberValue(management != null && management.GetType().Name == prop[1] ? management : null, prop, 2);
			}

			protected override object EvaluateResourceValue(string resourceName, bool evaluate)
			{
				object res = base.EvaluateResourceValue(resourceName, evaluate);
				if (!evaluate)
					return res;
				object service = CServiceManager.Instance.ServiceWrappers["ResourcesServiceProvider"].Service;
				return service.GetType().GetMethod("GetPackageString").Invoke(service, new object[] { TextExpressionChecker.Split(resourceName, '.')[1].Trim('"') });
			}

			/// <summary>
			/// The value of the members parts[first], parts[first + 1] ... one after the other from
			/// value: a property, a field or a method without parameters (as ToString). A missing
			/// object on the way throws NullReferenceException, which gives the expression its default.
			/// </summary>
			private static object MemberValue(object value, string[] parts, int first)
			{
				for (int i = first; i < parts.Length; i++)
				{
					Type type = value.GetType();
					PropertyInfo property = type.GetProperty(parts[i]);
					FieldInfo field = type.GetField(parts[i]);
					value = property != null ? property.GetValue(value, null)
						: field != null ? field.GetValue(value) : type.GetMethod(parts[i], Type.EmptyTypes).Invoke(value, null);
				}
				return value;
			}

			protected override object EvaluateServiceValue(string serviceName, bool evaluate)
			{
				object res = base.EvaluateServiceValue(serviceName, evaluate);
				if (!evaluate)
					return res;
				string[] servProp = serviceName.Split('.');
				IServiceWrapper wrapper = CServiceManager.Instance.ServiceWrappers[servProp[servProp.Length - 2]];
				if (servProp[servProp.Length - 1] == "Started")
					return wrapper.IsStarted;
				object service = wrapper.Service;
				if (service == null)
					return false;
				// A property, field or parameterless method (e.g. Vis3dServiceProvider.IsSceneWindowActive()).
				return MemberValue(service, servProp, servProp.Length - 1);
			}

			protected override object EvaluateCommandValue(string commandName, bool evaluate)
			{
				object res = base.EvaluateCommandValue(commandName, evaluate);
				if (!evaluate)
					return res;
				string[] prop = commandName.Split('.');
				return !ApplicationCommands.Instance.FindCommandOnCmdLine(prop[prop.Length - 2]).IsEmpty;
			}
		}
	}
}
