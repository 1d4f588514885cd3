using System;
using System.Collections.Generic;
using System.Resources;
using System.Windows.Forms;
using ELDENIA.ADK.UI.Layouts;
using ELDENIA.ADK.UI.Services;

namespace ELDENIA.ADK.UI.ToolWindows
{
	/// <summary>
	/// Base of the tool windows registered with [ToolWnd]. The tool windows service creates them
	/// with itself as argument, hosts them in the shell's main window and shows, hides and
	/// activates them; Caption is the text of the window's tab, DisplayName the text of its View
	/// menu item. Strings come from the resources of the window's assembly (ResManager).
	/// </summary>
	public class ToolWindow : UserControl
	{
		protected ToolWindowsServiceProvider m_serviceprovider;
		private string m_caption = "";
		private string m_displayName = "";
		private ResourceManager m_resManager;
		private bool m_isToolVisible;

		public event EventHandler ToolVisibleChanged;
		public event EventHandler CaptionChanged;

		/// <summary>
		/// Designer constructor.
		/// </summary>
		public ToolWindow()
		{
		}

		public ToolWindow(ToolWindowsServiceProvider twsp)
		{
			m_serviceprovider = twsp;
		}

		public string Caption
		{
			get { return m_caption; }
			set
			{
				m_caption = value == null ? "" : value;
				if (CaptionChanged != null)
					CaptionChanged(this, EventArgs.Empty);
			}
		}

		public string DisplayName
		{
			get { return m_displayName; }
			set { m_displayName = value == null ? "" : value; }
		}

		/// <summary>
		/// The strings of the window's assembly: its resource file named after the assembly.
		/// </summary>
		public ResourceManager ResManager
		{
			get
			{
				if (m_resManager == null)
				{
					string baseName = ResourceHelper.SearchAssemblyResourceFile(GetType().Assembly);
					m_resManager = new ResourceManager(baseName != null ? baseName : GetType().Assembly.GetName().Name, GetType().Assembly);
				}
				return m_resManager;
			}
		}

		/// <summary>
		/// Sets Caption and DisplayName (and other texts) from the resources.
		/// </summary>
		protected virtual void InitializeCulture()
		{
		}

		internal void InitializeCultureInternal()
		{
			InitializeCulture();
		}

		/// <summary>
		/// Sets Caption and DisplayName from the text resources of the packages (keys
		/// "&lt;class name&gt;.Caption" and ".DisplayName"); false when they hold none.
		/// </summary>
		protected bool InitializeCultureFromPackageResources()
		{
			ResourcesServiceProvider rsp = ResourcesServiceProvider.Instance;
			if (rsp == null)
				return false;
			string caption = rsp.GetPackageString(GetType().Name + ".Caption");
			if (caption == null)
				return false;
			Caption = caption;
			string displayName = rsp.GetPackageString(GetType().Name + ".DisplayName");
			DisplayName = displayName != null ? displayName : caption;
			return true;
		}

		/// <summary>
		/// The controls that the Edit commands (copy, select all ...) act on when focused.
		/// </summary>
		protected virtual IEnumerable<Control> ProvideActiveControlSet()
		{
			yield return this;
		}

		/// <summary>
		/// The layouts (sizes, splitters) that are kept from one session to the next.
		/// </summary>
		protected virtual IEnumerable<ControlLayout> ProvidePersistentLayout()
		{
			yield break;
		}

		/// <summary>
		/// The data states (expanded nodes, selection) that are kept with the document.
		/// </summary>
		protected virtual IEnumerable<ControlLayout> ProvidePersistentDataState()
		{
			yield break;
		}

		protected virtual bool BeforeRestoreDataState()
		{
			return true;
		}

		protected virtual void AfterRestoreDataState()
		{
		}

		/// <summary>
		/// Stores the window's layouts and data states into layout.
		/// </summary>
		public void StoreLayout(Layout layout)
		{
			foreach (ControlLayout cl in ProvidePersistentLayout())
				cl.StoreLayout(layout);
			foreach (ControlLayout cl in ProvidePersistentDataState())
				cl.StoreLayout(layout);
		}

		/// <summary>
		/// Restores the window's layouts and data states from layout.
		/// </summary>
		public void RestoreLayout(Layout layout)
		{
			foreach (ControlLayout cl in ProvidePersistentLayout())
				cl.RestoreLayout(layout);
			if (BeforeRestoreDataState())
			{
				foreach (ControlLayout cl in ProvidePersistentDataState())
					cl.RestoreLayout(layout);
				AfterRestoreDataState();
			}
		}

		/// <summary>
		/// True while the window is shown in the main window.
		/// </summary>
		public bool IsToolVisible
		{
			get { return m_isToolVisible; }
		}

		internal void SetToolVisible(bool visible)
		{
			if (m_isToolVisible == visible)
				return;
			m_isToolVisible = visible;
			if (ToolVisibleChanged != null)
				ToolVisibleChanged(this, EventArgs.Empty);
		}

		/// <summary>
		/// Shows the window (and gives it the focus when focus is true).
		/// </summary>
		public void ActivateTool(bool focus)
		{
			if (m_serviceprovider != null)
				m_serviceprovider.ShowToolWindow(this, focus);
		}
	}
}
