using System;
using System.Drawing;
using System.Windows.Forms;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// The shell's main window: the menu bar (filled by the menu service from the registered
	/// packages), the toolbar, the status bar, a panel on the left where tool windows sit and the
	/// MDI area where editor windows open.
	/// </summary>
	public class ShellForm : Form
	{
		private MainMenu m_mainMenu;
		private ToolBar m_toolBar;
		private StatusBar m_statusBar;
		private StatusBarPanel m_statusPanel;
		private Panel m_toolWindowArea;
		private Splitter m_splitter;

		public ShellForm()
		{
			m_mainMenu = new MainMenu();
			m_toolBar = new ToolBar();
			m_statusBar = new StatusBar();
			m_statusPanel = new StatusBarPanel();
			m_toolWindowArea = new Panel();
			m_splitter = new Splitter();

			SuspendLayout();
			Text = GeneralProperties.Instance.ProductName;
			Size = new Size(1024, 768);
			StartPosition = FormStartPosition.CenterScreen;
			IsMdiContainer = true;
			Menu = m_mainMenu;

			m_toolBar.Appearance = ToolBarAppearance.Flat;
			m_toolBar.Dock = DockStyle.Top;
			m_toolBar.ShowToolTips = true;

			m_statusPanel.AutoSize = StatusBarPanelAutoSize.Spring;
			m_statusPanel.Text = "Ready";
			m_statusBar.Panels.Add(m_statusPanel);
			m_statusBar.ShowPanels = true;
			m_statusBar.Dock = DockStyle.Bottom;

			m_toolWindowArea.Dock = DockStyle.Left;
			m_toolWindowArea.Width = 250;
			m_splitter.Dock = DockStyle.Left;

			Controls.Add(m_splitter);
			Controls.Add(m_toolWindowArea);
			Controls.Add(m_toolBar);
			Controls.Add(m_statusBar);
			ResumeLayout(false);
		}

		public MainMenu MainMenu
		{
			get { return m_mainMenu; }
		}

		public ToolBar ToolBar
		{
			get { return m_toolBar; }
		}

		public StatusBar StatusBar
		{
			get { return m_statusBar; }
		}

		/// <summary>
		/// Where tool windows are placed.
		/// </summary>
		public Panel ToolWindowArea
		{
			get { return m_toolWindowArea; }
		}

		/// <summary>
		/// Text of the status bar (menu items show their status bar text here).
		/// </summary>
		public string StatusText
		{
			get { return m_statusPanel.Text; }
			set { m_statusPanel.Text = value; }
		}
	}
}
