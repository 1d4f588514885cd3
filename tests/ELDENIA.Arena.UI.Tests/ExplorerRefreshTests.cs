using System;
using System.ComponentModel;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Editors;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.SimanDataProvider;
using ELDENIA.Arena.SimanDataProvider.Tests;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena3D.Design;
using EngineLibrary;
using Xunit;

namespace ELDENIA.Arena.UI.Tests
{
	/// <summary>The explorers follow what the 3D package tells of its objects: added, renamed, a run's binding; the
	/// document's node shows its library's style classes.</summary>
	[Collection("Shell")]
	public class ExplorerRefreshTests
	{
		public ExplorerRefreshTests(ShellFixture shell)
		{
		}

		/// <summary>A storage dropped from the toolbox, its name changed in the Properties window and
		/// a view saved with View > Save View show in the Editor Explorer, whose Views are the saved views alone;
		/// Set Active View on the saved view's node shows that view.</summary>
		[Fact]
		public void ADroppedStorageItsNewNameAndASavedViewShowInTheEditorExplorer()
		{
			SceneWindow window = Open(typeof(EditorExplorerToolWindow));
			try
			{
				ELDENIA.ADK.UI.ToolWindows.ToolboxItem storage = window.BCScene.GetToolboxGroups().SelectMany(g => g.Items).Single(i => i.Caption == "Storage");
				EngineLibraryControl engine = window.GetEngineLibraryControl();
				System.Drawing.Point p = engine.PointToScreen(new System.Drawing.Point(engine.Width / 2, engine.Height / 2));
				typeof(System.Windows.Forms.Control).GetMethod("OnDragDrop", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(engine,
					new object[] { new DragEventArgs(new DataObject(storage.Data), 0, p.X, p.Y, DragDropEffects.Copy, DragDropEffects.Copy) });
				Assert.Equal(new[] { "Storage 1" }, Children("Storages"));

				ELDENIA.Arena3D.Design.Storage data = window.OMScene.Storages[0];
				object wrapper = window.SceneObjectManager.GetBClass(data.ID).PGWObject;
				TypeDescriptor.GetProperties(wrapper)["Name"].SetValue(wrapper, "Lobby");
				Assert.Equal(new[] { "Lobby" }, Children("Storages"));

				Turn(engine, new Vector(5, 6, 7), new Vector(1, 2, 0));
				Timer answer = new Timer { Interval = 50 };
				answer.Tick += delegate
				{
					SaveViewDialog dlg = Application.OpenForms.OfType<SaveViewDialog>().FirstOrDefault();
					if (dlg != null && dlg.Visible)
					{
						answer.Stop();
						dlg.SelectedViewName = "Door";
						dlg.DialogResult = DialogResult.OK;
					}
				};
				answer.Start();
				ViewMenu("&Save View");
				Assert.Equal(new[] { "Door" }, Children("Views"));

				Turn(engine, new Vector(100, 100, 100), new Vector(0, 0, 0));
				EditorExplorerToolWindow.Instance.CurrentNodeID = window.OMScene.Cameras.Cast<Camera>().Single(c => c.Name == "Door").ID;
				ViewMenu("Set Active &View");
				Assert.Equal(5, engine.Scene.Cameras[0].Position.X);
			}
			finally
			{
				window.Close();
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}

		/// <summary>When a playback starts, the Editor Explorer shows the scene's station bound or unbound to
		/// the file's stations and the model objects that no scene object shows as proxies.</summary>
		[Fact]
		public void TheModelsUnboundObjectsShowAsProxiesWhenARunStarts()
		{
			SceneWindow window = Open(typeof(EditorExplorerToolWindow));
			string pbf = System.IO.Path.Combine(System.IO.Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".pbf");
			BankPlayback.Write(false, 559).Save(pbf);
			ArenaServiceProvider asp = ArenaServiceProvider.Instance;
			try
			{
				BCLocation.ActionAdd(window, window.BCScene, "Vault", false, new Vector(0, 0, 0));
				Assert.Equal(new[] { "Vault" }, Children("Stations"));

				asp.StartSimulation(() => new SimanPBFInterpreter(pbf));
				DateTime end = DateTime.Now.AddSeconds(20);
				while (asp.Engine.State.Replication == 0 && DateTime.Now < end)
					Application.DoEvents();
				Assert.Equal(new[] { "Entrance", "Exit", "Vault" }, Children("Stations").OrderBy(n => n));
				Assert.Equal(new[] { "Lobby" }, Children("Storages"));
			}
			finally
			{
				asp.StopSimulationWithMenuHandler(null, EventArgs.Empty);
				File.Delete(pbf);
				window.Close();
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}

		/// <summary>The Explorer shows the document's node with its library's Style Classes folder, in
		/// which the default style class made for a resource added to the scene shows.</summary>
		[Fact]
		public void TheDocumentsNodeShowsItsLibrarysStyleClasses()
		{
			SceneWindow window = Open(typeof(DocumentExplorerToolWindow));
			try
			{
				TreeNode root = DocumentExplorerToolWindow.Instance.RootNode;
				Assert.Equal(new[] { "Scene Layout", "Style Classes" }, root.Nodes.Cast<TreeNode>().Select(n => n.Text).OrderBy(n => n));
				BCResource.ActionAdd(window, window.BCScene, "Teller", false, new Vector(5, 5, 0), new Vector(0, 0, 0), 1);
				TreeNode styles = DocumentExplorerToolWindow.Instance.RootNode.Nodes.Cast<TreeNode>().Single(n => n.Text == "Style Classes");
				Assert.Equal(new[] { BCSceneNodeTemplate.DEFAULT_STYLE_NAME }, styles.Nodes.Cast<TreeNode>().Select(n => n.Text));
			}
			finally
			{
				window.Close();
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}

		/// <summary>A new "3D" visualization, open, with its scene window, and the explorer window shown.</summary>
		private static SceneWindow Open(Type explorer)
		{
			BCVisualization2 bc = (BCVisualization2)BCVisualization2.CreateDocument("3D");
			CDataAccessServiceProvider.Instance.DocumentPort.Load(bc, "/tmp/Explorer.vis", "Application",
				DocumentExtensionCategory.Project, EditMode.ReadWrite, null);
			SceneWindow window = (SceneWindow)EditorWindowsServiceProvider.Instance.OpenEditor(bc.SceneDesign);
			ToolWindowsServiceProvider.Instance.ShowToolWindow(explorer);
			for (int i = 0; i < 20; i++)
				Application.DoEvents();
			return window;
		}

		/// <summary>The texts of the Editor Explorer's nodes under the folder of that text.</summary>
		private static string[] Children(string folder)
		{
			TreeNode node = Find(EditorExplorerToolWindow.Instance.RootNode.Nodes, folder);
			return node.Nodes.Cast<TreeNode>().Select(n => n.Text).ToArray();
		}

		private static TreeNode Find(TreeNodeCollection nodes, string text)
		{
			foreach (TreeNode node in nodes)
			{
				TreeNode found = node.Text == text ? node : Find(node.Nodes, text);
				if (found != null)
					return found;
			}
			return null;
		}

		/// <summary>The user moves the camera of view 0.</summary>
		private static void Turn(EngineLibraryControl engine, Vector position, Vector target)
		{
			CCommandBatch batch = new CCommandBatch();
			batch.AddCommandToList(new CCommandSetCamera { cameraIndex = 0, cameraType = engine.Scene.Cameras[0].Type, position = position, target = target });
			engine.RunCommandBatch(batch);
		}

		/// <summary>Clicks an enabled item of the shell's View menu.</summary>
		private static void ViewMenu(string text)
		{
			MenuItem view = ((Form)CServiceManager.Instance.Parent).Menu.MenuItems.Cast<MenuItem>().Single(m => m.Text == "View");
			typeof(MenuItem).GetMethod("OnPopup", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(view, new object[] { EventArgs.Empty });
			MenuItem item = view.MenuItems.Cast<MenuItem>().Single(m => m.Text == text);
			Assert.True(item.Enabled, text);
			item.PerformClick();
		}
	}
}
