using System;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.RenderClasses;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena3D.Design;
using Xunit;

namespace ELDENIA.Arena.UI.Tests
{
	[Collection("Shell")]
	public class EditorWindowTests
	{
		public EditorWindowTests(ShellFixture shell)
		{
		}

		/// <summary>A new "3D" document with a saved view, loaded, its scene window open.</summary>
		private static SceneWindow OpenScene(out Scene scene)
		{
			BCVisualization2 bc = (BCVisualization2)BCVisualization2.CreateDocument("3D");
			scene = bc.Data.SceneDesign;
			scene.Cameras.Add("Door", CameraType.Perspective);
			CDataAccessServiceProvider.Instance.DocumentPort.Load(bc, "/tmp/Editors.vis", "Application",
				DocumentExtensionCategory.Project, EditMode.ReadWrite, null);
			SceneWindow window = (SceneWindow)EditorWindowsServiceProvider.Instance.OpenEditor(bc.SceneDesign);
			for (int i = 0; i < 20; i++)
				Application.DoEvents();
			return window;
		}

		/// <summary>The Scene Layout Editor, opened from the Explorer's Views Config.</summary>
		private static SceneLayoutEditor OpenLayoutEditor()
		{
			ToolWindowsServiceProvider.Instance.ShowToolWindow(typeof(DocumentExplorerToolWindow));
			Application.DoEvents();
			TreeNode sceneNode = DocumentExplorerToolWindow.Instance.RootNode.Nodes.Cast<TreeNode>().Single(n => n.Text == "Scene Layout");
			sceneNode.Nodes.Cast<RCBase>().Single(n => n.Text == "Views Config").InvokeOnDoubleClick(null);
			for (int i = 0; i < 20; i++)
				Application.DoEvents();
			return (SceneLayoutEditor)EditorWindowsServiceProvider.Instance.EditorWindows.GetEditorsByID("SceneLayout").Single();
		}

		/// <summary>The layout editor closed by its window's close box (Form.Close) keeps its layout in the
		/// scene's Views Config, and shows it again when it is opened again.</summary>
		[Fact]
		public void ClosingTheLayoutEditorsWindowAppliesItsLayout()
		{
			Scene scene;
			SceneWindow window = OpenScene(out scene);
			try
			{
				SceneLayoutEditor editor = OpenLayoutEditor();
				ToolboxGroup[] toolbox = editor.DataObject.GetContextRoot().GetToolboxGroups();
				editor.Panel.DropToolboxType((ELDENIA.ADK.UI.ToolboxType)toolbox[1].Items.Single(t => t.Caption == "Split Horizontally").Data);
				editor.Close();
				Assert.IsType<Container>(scene.Config.Layout.Component);

				editor = OpenLayoutEditor();
				Assert.NotNull(editor.Panel.Panel1);
				editor.Close();
			}
			finally
			{
				window.Close();
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}

		/// <summary>Active editor: the scene window brought to the front under the layout editor by a click in it, which
		/// on Mono gives it the focus but raises no Activated, is the active editor whose View items show.</summary>
		[Fact]
		public void TheEditorInFrontIsTheActiveEditor()
		{
			Scene scene;
			SceneWindow window = OpenScene(out scene);
			try
			{
				SceneLayoutEditor editor = OpenLayoutEditor();
				Assert.Same(editor, EditorWindowsServiceProvider.Instance.ActiveEditorWindow);
				window.Focus();
				Application.DoEvents();
				Assert.Same(window, EditorWindowsServiceProvider.Instance.ActiveEditorWindow);
				Assert.True(Vis3dServiceProvider.Instance.IsSceneWindowActive());
				editor.Close();
			}
			finally
			{
				window.Close();
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}

		/// <summary>With the scene window maximized, the menu bar Mono shows (clones of the shell's items) opens
		/// its menus with their states and runs their items: View > Split View splits the scene window.</summary>
		[Fact]
		public void TheMenusOfAMaximizedSceneWindowRunTheirItems()
		{
			Scene scene;
			SceneWindow window = OpenScene(out scene);
			try
			{
				window.WindowState = FormWindowState.Maximized;
				Application.DoEvents();
				Form shell = (Form)CServiceManager.Instance.Parent;
				Menu bar = (Menu)typeof(Form).GetProperty("ActiveMenu", BindingFlags.NonPublic | BindingFlags.Instance).GetValue(shell, null);
				Assert.NotSame(shell.Menu, bar);
				MenuItem view = bar.MenuItems.Cast<MenuItem>().Single(m => m.Text == "View");
				typeof(MenuItem).GetMethod("OnPopup", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(view, new object[] { EventArgs.Empty });
				MenuItem split = view.MenuItems.Cast<MenuItem>().Single(m => m.Text == "Spl&it View");
				split.PerformSelect();
				split.PerformClick();
				Assert.Equal(SceneWindowDisplayType.Split, window.DisplayType);
				view.MenuItems.Cast<MenuItem>().Single(m => m.Text == "&Output").PerformClick();
				Assert.True(((ToolWindow)shell.Menu.MenuItems.Cast<MenuItem>().Single(m => m.Text == "View").MenuItems.Cast<MenuItem>().Single(m => m.Text == "&Output").Tag).IsToolVisible);
			}
			finally
			{
				window.Close();
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}
	}
}
