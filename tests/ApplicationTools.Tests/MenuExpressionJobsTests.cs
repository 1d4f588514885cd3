using System;
using System.Windows.Forms;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.ToolWindows;
using Xunit;

// A toolbar button for the test menu item below.
[assembly: ToolbarItem("Test/DocumentTools", 1)]

namespace ELDENIA.ADK.UI.Tests
{
	/// <summary>
	/// A menu item whose state and tool tip follow a state and a tool window.
	/// </summary>
	public class ExpressionTestMenu : IDisposable
	{
		[MenuItemServiceProviderMethod("Test/DocumentTools", "&Document Tools", 100, null, "Document tools", Shortcut.None,
			"STATE.DataAccess_DocumentLoaded", "EqualStr(STATE.DataAccess_DocumentLoaded.Value.ToString, \"True\") OR TOOLWINDOW.OutputToolWindow.IsToolVisible",
			"TOOLWINDOW.OutputToolWindow.IsToolVisible", MenuItemMergeType.Undefined, null,
			"((STATE.DataAccess_DocumentLoaded)->RESOURCE.\"OutputTool.Caption\")|((TRUE)->\"No document\")")]
		public void DocumentTools(object sender, EventArgs e)
		{
		}

		[MenuItemServiceProviderMethod("Test/Missing", "&Missing", 200, null, null, Shortcut.None,
			"STATE.Never_Set", "TOOLWINDOW.NoWindow.IsToolVisible", "MANAGEMENT.NoManagement.IsOpen")]
		public void Missing(object sender, EventArgs e)
		{
		}

		public void Dispose()
		{
		}
	}

	/// <summary>
	/// Menu and toolbar condition expressions in the started shell.
	/// </summary>
	[Collection("Shell")]
	public class MenuExpressionJobsTests
	{
		private readonly ShellFixture m_shell;

		public MenuExpressionJobsTests(ShellFixture shell)
		{
			m_shell = shell;
		}

		// A registered item is enabled, shown and checked by the state of the open document
		// and the Output window; its toolbar button's tool tip follows the same state.
		[Fact]
		public void ItemsFollowTheStatesAndToolWindowsOfTheirExpressions()
		{
			MenuItem item = null;
			foreach (MenuItem menu in m_shell.Form.MainMenu.MenuItems)
				if (menu.Text == "Test")
					item = menu.MenuItems[0];
			ToolBarButton button = null;
			foreach (ToolBarButton b in m_shell.Form.ToolBar.Buttons)
				if (b.Text == "Document Tools")
					button = b;
			MenuItem output = m_shell.ViewItem("Output");
			if (OutputToolWindow.Instance != null && OutputToolWindow.Instance.IsToolVisible)
				ToolWindowsServiceProvider.Instance.HideToolWindow(OutputToolWindow.Instance);
			CDataAccessServiceProvider.Instance.DocumentPort.Close();

			MenuServiceProvider.Instance.UpdateItemState(item);
			Application.RaiseIdle(EventArgs.Empty);
			Assert.False(item.Enabled);
			Assert.False(item.Visible);
			Assert.False(item.Checked);
			Assert.Equal("No document", button.ToolTipText);

			CDataAccessServiceProvider.Instance.DocumentPort.Load(new BCTestDocument(new TestDocument()), "/tmp/Plant.doe", "Application",
				DocumentExtensionCategory.Project, EditMode.ReadWrite, null);
			try
			{
				MenuServiceProvider.Instance.UpdateItemState(item);
				Application.RaiseIdle(EventArgs.Empty);
				Assert.True(item.Enabled);
				Assert.True(item.Visible);
				Assert.False(item.Checked);
				Assert.Equal("Output", button.ToolTipText);
				Assert.True(button.Enabled);
				Assert.False(button.Pushed);

				output.PerformClick();
				MenuServiceProvider.Instance.UpdateItemState(item);
				Application.RaiseIdle(EventArgs.Empty);
				Assert.True(item.Checked);
				Assert.True(button.Pushed);
			}
			finally
			{
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
			MenuServiceProvider.Instance.UpdateItemState(item);
			Assert.False(item.Enabled);
			Assert.True(item.Visible);
		}

		// A state never set, a window or a document management that is not there give each
		// expression its default: enabled and visible, not checked.
		[Fact]
		public void TermsOfWhatIsNotThereGiveTheDefault()
		{
			MenuItem item = null;
			foreach (MenuItem menu in m_shell.Form.MainMenu.MenuItems)
				if (menu.Text == "Test")
					item = menu.MenuItems[1];
			MenuServiceProvider.Instance.UpdateItemState(item);
			Assert.True(item.Enabled);
			Assert.True(item.Visible);
			Assert.False(item.Checked);
		}
	}
}
