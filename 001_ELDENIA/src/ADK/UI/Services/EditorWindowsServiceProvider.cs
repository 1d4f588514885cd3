using System;
using System.Windows.Forms;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Editors;
using ELDENIA.ADK.UI.Navigation;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.States;

namespace ELDENIA.ADK.UI.Services
{
	/// <summary>
	/// The editor windows service: opens the editor window registered for a business object's
	/// data class as an MDI child of the main window (or activates the one already open), keeps
	/// the open editors and publishes EditorWindows_LastEditorChange when one opens, is
	/// activated or closes.
	/// </summary>
	[ServiceProvider(ServiceStartup.Auto, new string[] { "CRegistryServiceProvider", "CStateServiceProvider" })]
	public class EditorWindowsServiceProvider : IDisposable, INavigationService, IEditorWindowsService
	{
		private static EditorWindowsServiceProvider m_instance;
		private EditorWindowsCollection m_editorWindows = new EditorWindowsCollection();
		private EditorWindow m_activeEditorWindow;

		public EditorWindowsServiceProvider()
		{
			m_instance = this;
		}

		public static EditorWindowsServiceProvider Instance
		{
			get { return m_instance; }
		}

		public string ID
		{
			get { return GetType().Name; }
		}

		public EditorWindowsCollection EditorWindows
		{
			get { return m_editorWindows; }
		}

		public EditorWindow ActiveEditorWindow
		{
			get { return m_activeEditorWindow; }
		}

		/// <summary>
		/// Opens (or activates) the editor of dataObject; null when no editor is registered for its
		/// data class.
		/// </summary>
		public EditorWindow OpenEditor(BCBase dataObject)
		{
			EditorWindow[] open = m_editorWindows.GetEditorsByDataObject(dataObject);
			if (open.Length > 0)
			{
				open[0].Activate();
				return open[0];
			}
			CRegistryNode node = null;
			CRegistryServiceProvider rsp = (CRegistryServiceProvider)CServiceManager.Instance.Services[typeof(CRegistryServiceProvider)];
			for (Type t = dataObject.UnderlyingData == null ? null : dataObject.UnderlyingData.GetType(); t != null && node == null; t = t.BaseType)
				foreach (CRegistryNode n in rsp.SelectNodes("//editorWindow[@dataClass='" + t.FullName + "']"))
					if (node == null || n.Attributes["default"] == bool.TrueString)
						node = n;
			if (node == null)
				return null;
			Type type = ReflectionHelper.GetTypeFromAssembly(node.Attributes["assembly"], node.Attributes["class"]);
			EditorWindow ew = (EditorWindow)Activator.CreateInstance(type, new object[] { this, dataObject });
			ew.EditorID = node.Attributes["id"];
			AddEditorWindow(ew);
			ew.ShowEditorWindow();
			return ew;
		}

		/// <summary>
		/// Takes an editor into the open editors: MDI child of the main window, followed when it
		/// is activated and closed.
		/// </summary>
		public void AddEditorWindow(EditorWindow ew)
		{
			Form parent = CServiceManager.IsInitialized ? CServiceManager.Instance.Parent : null;
			if (parent != null && parent.IsMdiContainer)
				ew.MdiParent = parent;
			m_editorWindows.Add(ew);
			ew.Activated += new EventHandler(EditorWindow_Activated);
			ew.GotFocus += new EventHandler(EditorWindow_GotFocus);
			ew.FormClosed += new FormClosedEventHandler(EditorWindow_FormClosed);
			m_activeEditorWindow = ew;
			CStateServiceProvider.Instance.SetState(new EditorWindows_LastEditorChange(EditorChangeAction.OpenDocument, ew));
		}

		private void EditorWindow_Activated(object sender, EventArgs e)
		{
			m_activeEditorWindow = (EditorWindow)sender;
			CStateServiceProvider.Instance.SetState(new EditorWindows_LastEditorChange(EditorChangeAction.ActivatedDocument, m_activeEditorWindow));
		}

		/// <summary>
		/// Mono raises no Activated for an MDI child that a click in it brings to the front, but
		/// gives it the focus: the editor in front is followed from there.
		/// </summary>
		private void EditorWindow_GotFocus(object sender, EventArgs e)
		{
			if (sender != m_activeEditorWindow)
				EditorWindow_Activated(sender, e);
		}

		private void EditorWindow_FormClosed(object sender, FormClosedEventArgs e)
		{
			EditorWindow ew = (EditorWindow)sender;
			m_editorWindows.Remove(ew);
			if (m_activeEditorWindow == ew)
				m_activeEditorWindow = m_editorWindows.Count > 0 ? m_editorWindows[m_editorWindows.Count - 1] : null;
			CStateServiceProvider.Instance.SetState(new EditorWindows_LastEditorChange(EditorChangeAction.ClosedDocument, ew));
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
		/// Activates the open editor of the navigation's object, and navigates the editor to the next segment's
		/// object; false when none is open.
		/// </summary>
		public bool NavigateObject(NavigationInfo navigationInfo)
		{
			string id = navigationInfo.NavigationPath != null ? navigationInfo.NavigationPath.DataObjectID : null;
			foreach (EditorWindow ew in m_editorWindows)
				if (id != null && ew.DataObject != null && ew.DataObject.ID == id)
				{
					ew.Activate();
					// The rest of the path is the object inside the editor.
					if (ew is INavigationService && navigationInfo.MoveToNextSegment())
						return ((INavigationService)ew).NavigateObject(navigationInfo);
					return true;
				}
			return false;
		}

		public NavigationInfo CreateNavigationInfo(object targetObject)
		{
			return NavigationServiceProvider.Instance.CreateNavigationInfo(targetObject);
		}

		public void Dispose()
		{
			if (m_instance == this)
				m_instance = null;
		}
	}
}
