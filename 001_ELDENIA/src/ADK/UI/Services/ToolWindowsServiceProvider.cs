using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using ELDENIA.ADK.UI.Commands;
using ELDENIA.ADK.UI.Navigation;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.ToolWindows;

namespace ELDENIA.ADK.UI.Services
{
	/// <summary>
	/// The tool windows service: creates the tool windows that the packages register with
	/// [ToolWnd] (development tools only with /debug), hosts them as tabs in the tool window area
	/// of the shell's main window, and gives each a View menu item (with its shortcut) that shows
	/// it, or hides it when it is the active tab.
	/// </summary>
	[ServiceProvider(ServiceStartup.Auto, new string[] { "CRegistryServiceProvider", "CStateServiceProvider", "GraphicsServiceProvider",
		"CDataAccessServiceProvider", "EditorWindowsServiceProvider", "ResourcesServiceProvider" })]
	public class ToolWindowsServiceProvider : IPackageService, INavigationService
	{
		private const string VIEW_MENU = "&View";

		private static ToolWindowsServiceProvider m_instance;

		private Hashtable m_toolWindows = new Hashtable();
		private Dictionary<string, CRegistryNode> m_nodes = new Dictionary<string, CRegistryNode>();
		private Dictionary<ToolWindow, TabPage> m_pages = new Dictionary<ToolWindow, TabPage>();
		private TabControl m_host;
		private MenuItem m_viewMenu;

		/// <summary>
		/// Raised with true before a window style layout is loaded, with false after.
		/// </summary>
		public event BoolStateChangeEventHandler LoadingWindowStyleLayout;

		public ToolWindowsServiceProvider()
		{
			m_instance = this;
		}

		public static ToolWindowsServiceProvider Instance
		{
			get { return m_instance; }
		}

		public CServiceManager ServiceManager
		{
			get { return CServiceManager.Instance; }
		}

		/// <summary>
		/// The created tool windows by instance id (the class name).
		/// </summary>
		public Hashtable ToolWindows
		{
			get { return m_toolWindows; }
		}

		/// <summary>
		/// The tool window of a class, created when first asked for.
		/// </summary>
		public ToolWindow this[Type toolWindowType]
		{
			get
			{
				ToolWindow tw = m_toolWindows[toolWindowType.Name] as ToolWindow;
				if (tw == null && m_nodes.ContainsKey(toolWindowType.Name))
					tw = CreateToolWindow(toolWindowType.Name);
				return tw;
			}
		}

		/// <summary>
		/// Reads the registered tool windows, creates them and adds their View menu items.
		/// </summary>
		public void Initialize()
		{
			CRegistryServiceProvider rsp = (CRegistryServiceProvider)ServiceManager.Services[typeof(CRegistryServiceProvider)];
			bool debug = !ApplicationCommands.Debug.IsEmpty;
			foreach (CRegistryNode node in rsp.SelectNodes("//applicationPackages/package/toolWindows/toolWindow"))
				if (debug || node.Attributes["developmentTool"] == null)
					m_nodes[node.Attributes["id"]] = node;

			ShellForm shell = ServiceManager.Parent as ShellForm;
			if (shell != null)
			{
				m_host = new TabControl();
				m_host.Dock = DockStyle.Fill;
				m_host.Visible = false;
				shell.ToolWindowArea.Controls.Add(m_host);
				m_viewMenu = FindOrAddMenu(shell.MainMenu.MenuItems, VIEW_MENU);
			}
			foreach (string id in m_nodes.Keys)
			{
				ToolWindow tw = m_toolWindows[id] as ToolWindow;
				if (tw == null)
					tw = CreateToolWindow(id);
				if (tw != null && m_viewMenu != null)
					AddViewMenuItem(tw, m_nodes[id]);
			}
		}

		private ToolWindow CreateToolWindow(string id)
		{
			CRegistryNode node = m_nodes[id];
			try
			{
				Type type = ReflectionHelper.GetTypeFromAssembly(node.Attributes["assembly"], node.Attributes["class"]);
				ToolWindow tw = (ToolWindow)Activator.CreateInstance(type, new object[] { this });
				m_toolWindows[id] = tw;
				tw.Dock = DockStyle.Fill;
				tw.InitializeCultureInternal();
				tw.CaptionChanged += new EventHandler(ToolWindow_CaptionChanged);
				return tw;
			}
			catch (Exception ex)
			{
				CReports.ReportError(ex);
				return null;
			}
		}

		private static MenuItem FindOrAddMenu(Menu.MenuItemCollection items, string text)
		{
			foreach (MenuItem item in items)
				if (item.Text.Replace("&", "") == text.Replace("&", ""))
					return item;
			MenuItem menu = new MenuItem(text);
			// The View menu follows the File menu.
			items.Add(Math.Min(1, items.Count), menu);
			return menu;
		}

		private void AddViewMenuItem(ToolWindow tw, CRegistryNode node)
		{
			string text = tw.DisplayName != "" ? tw.DisplayName : (tw.Caption != "" ? tw.Caption : node.Attributes["id"]);
			MenuItem item = new ToolWindowMenuItem(text, new EventHandler(ViewMenuItem_Click));
			item.Tag = tw;
			string shortcut = node.Attributes["shortcut"];
			if (shortcut != null)
				item.Shortcut = (Shortcut)Enum.Parse(typeof(Shortcut), shortcut);
			m_viewMenu.MenuItems.Add(item);
		}

		/// <summary>
		/// A tool window's View item: Mono shows the menu bar of a maximized editor as clones of the items, and a
		/// clone keeps the tool window (MenuItem.CloneMenu copies no Tag).
		/// </summary>
		private class ToolWindowMenuItem : MenuItem
		{
			public ToolWindowMenuItem(string text, EventHandler onClick) : base(text, onClick) { }

			public override MenuItem CloneMenu()
			{
				ToolWindowMenuItem item = new ToolWindowMenuItem(Text, null);
				item.CloneMenu(this);
				item.Tag = Tag;
				return item;
			}
		}

		private void ViewMenuItem_Click(object sender, EventArgs e)
		{
			ToolWindow tw = (ToolWindow)((MenuItem)sender).Tag;
			// A window that is already the visible tab is hidden again; any other is shown.
			if (tw.IsToolVisible && m_host != null && m_host.SelectedTab == m_pages[tw])
				HideToolWindow(tw);
			else
				ShowToolWindow(tw, true);
		}

		/// <summary>
		/// Shows a tool window as a tab of the tool window area and selects it.
		/// </summary>
		public void ShowToolWindow(ToolWindow tw, bool focus)
		{
			if (m_host == null)
			{
				tw.SetToolVisible(true);
				return;
			}
			TabPage page;
			if (!m_pages.TryGetValue(tw, out page))
			{
				page = new TabPage(tw.Caption);
				page.Controls.Add(tw);
				m_pages[tw] = page;
			}
			if (!m_host.TabPages.Contains(page))
				m_host.TabPages.Add(page);
			m_host.Visible = true;
			m_host.SelectedTab = page;
			tw.SetToolVisible(true);
			if (focus)
				tw.Focus();
		}

		/// <summary>
		/// Removes a tool window's tab; the window itself is kept for the next time.
		/// </summary>
		public void HideToolWindow(ToolWindow tw)
		{
			TabPage page;
			if (m_host != null && m_pages.TryGetValue(tw, out page))
			{
				// A selected tab hands the selection to a neighbour first: Mono reads the old index when the focus leaves the removed page.
				int index = m_host.TabPages.IndexOf(page);
				if (m_host.SelectedTab == page && m_host.TabPages.Count > 1)
					m_host.SelectedIndex = index == m_host.TabPages.Count - 1 ? index - 1 : index + 1;
				m_host.TabPages.Remove(page);
				m_host.Visible = m_host.TabPages.Count > 0;
			}
			tw.SetToolVisible(false);
		}

		public void ShowToolWindow(Type toolWindowType)
		{
			ToolWindow tw = this[toolWindowType];
			if (tw != null)
				ShowToolWindow(tw, true);
		}

		private void ToolWindow_CaptionChanged(object sender, EventArgs e)
		{
			TabPage page;
			if (m_pages.TryGetValue((ToolWindow)sender, out page))
				page.Text = ((ToolWindow)sender).Caption;
		}

		/// <summary>
		/// Loads a window style layout into the tool windows, telling them before and after.
		/// </summary>
		public void LoadLayout(ELDENIA.ADK.UI.Layouts.Layout layout)
		{
			if (LoadingWindowStyleLayout != null)
				LoadingWindowStyleLayout(this, new BoolStateChangeEventArgs(true));
			try
			{
				foreach (ToolWindow tw in m_toolWindows.Values)
					tw.RestoreLayout(layout);
			}
			finally
			{
				if (LoadingWindowStyleLayout != null)
					LoadingWindowStyleLayout(this, new BoolStateChangeEventArgs(false));
			}
		}

		#region INavigationService

		public string ID
		{
			get { return GetType().Name; }
		}

		public INavigationService ParentService
		{
			get { return NavigationServiceProvider.Instance; }
		}

		public NavigationServicePriority Priority
		{
			get { return NavigationServicePriority.Normal; }
		}

		/// <summary>
		/// Hands the navigation to the tool windows that navigate, highest priority first, until
		/// one of them finds the object.
		/// </summary>
		public bool NavigateObject(NavigationInfo navigationInfo)
		{
			List<INavigationService> services = new List<INavigationService>();
			foreach (object tw in m_toolWindows.Values)
				if (tw is INavigationService)
					services.Add((INavigationService)tw);
			services.Sort(delegate(INavigationService a, INavigationService b) { return b.Priority.CompareTo(a.Priority); });
			foreach (INavigationService service in services)
			{
				navigationInfo.MoveToFirstSegment();
				if (service.NavigateObject(navigationInfo))
					return true;
			}
			return false;
		}

		public NavigationInfo CreateNavigationInfo(object targetObject)
		{
			return NavigationServiceProvider.Instance != null ? NavigationServiceProvider.Instance.CreateNavigationInfo(targetObject) : null;
		}

		#endregion

		public void Dispose()
		{
			foreach (ToolWindow tw in m_toolWindows.Values)
				tw.Dispose();
			m_toolWindows.Clear();
			if (m_instance == this)
				m_instance = null;
		}
	}
}
