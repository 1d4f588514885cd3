using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Editors;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.UI.ToolWindows.Visualization;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic;
using ELDENIA.Arena3D.Design;
using EngineLibrary;
using Xunit;

namespace ELDENIA.Arena.UI.Tests
{
	[Collection("Shell")]
	public class SceneWindowTests
	{
		private readonly ShellFixture m_shell;

		public SceneWindowTests(ShellFixture shell)
		{
			m_shell = shell;
		}

		/// <summary>A new "3D" document gets a scene with its lights, and the scene window's object
		/// manager builds that scene on the engine control.</summary>
		[Fact]
		public void ANew3DDocumentsSceneIsBuiltOnTheEngine()
		{
		    BCVisualization bc = BCVisualization2.CreateDocument("3D");
		    Scene scene = bc.Data.SceneDesign;
		    Assert.NotNull(scene);
		    Assert.Equal(3, scene.Lights.Count);
		    scene.Stations.Add().Name = "Entrance";

		    using (EngineLibraryControl engine = new EngineLibraryControl())
		    {
		        Batch.InitBatch(engine);
		        Assert.True(engine.InitializeEngine(Color.White));
		        SceneObjectManager som = new SceneObjectManager(engine, scene);
		        som.PreBuildEditorScene();
		        som.BuildEditorScene();

		        Assert.Equal(4, som.GetBClasses().Length);
		        Assert.Equal(3, som.GetLights().Length);
		        BCSceneObjectBase station = som.GetLocations().Single();
		        Assert.Same(station, som.GetBClass(scene.Stations[0].ID));
		        Assert.Same(station, som.GetBClass(station.GetEngID()));
		        Assert.True(engine.Scene.Nodes.ContainsKey(station.GetEngID()));

		        som.RemoveObject(scene.Stations[0].ID);
		        Assert.False(som.Contains(scene.Stations[0].ID));
		        Assert.False(engine.Scene.Nodes.ContainsKey(station.GetEngID()));
		    }
		}

		/// <summary>A new "3D" visualization opens its scene in the scene window, which builds the
		/// scene (lights, a station) on the engine control; an object added from the toolbox is built on the engine.</summary>
		[Fact]
		public void ANew3DVisualizationOpensItsSceneWindow()
		{
			BCVisualization2 bc = (BCVisualization2)BCVisualization2.CreateDocument("3D");
			bc.Data.SceneDesign.Stations.Add().Name = "Entrance";
			CDataAccessServiceProvider.Instance.DocumentPort.Load(bc, "/tmp/Bank.vis", "Application",
				DocumentExtensionCategory.Project, EditMode.ReadWrite, null);
			try
			{
				SceneWindow window = EditorWindowsServiceProvider.Instance.OpenEditor(bc.SceneDesign) as SceneWindow;
				Assert.NotNull(window);
				for (int i = 0; i < 20; i++)
					Application.DoEvents();
				// The three lights, the station, and the active perspective and top cameras of the views.
				Assert.Equal(6, window.SceneObjectManager.GetBClasses().Length);
				EngineLibraryControl engine = window.GetEngineLibraryControl();
				Assert.True(engine.Scene.Nodes.Count >= 4, "nodes " + engine.Scene.Nodes.Count + ", batches " + engine.BatchCount + ", visible " + window.Visible);

				// A 3D image dropped from the toolbox is added to the scene, built on the engine, and kept
				// as one undoable action.
				string id = BCStaticGraphicsObject.ActionAdd(window, window.BCScene, "3D Image", ResourceType.Mesh,
					Vector.Empty.Clone(), Vector.Empty, 1, null);
				Assert.True(window.SceneObjectManager.Contains(id));
				Assert.Equal(1, bc.Data.SceneDesign.StaticGraphicObjects.Count);
				Assert.True(engine.Scene.Nodes.ContainsKey(window.SceneObjectManager.GetBClass(id).GetEngID()));
				Assert.True(window.History.CanUndo);

				// The object is moved in the engine (the engine reports the node's new place): the move is one more
				// action; undo puts it back, undo again removes the object, and redo brings both back.
				StaticGraphicsObject data = bc.Data.SceneDesign.StaticGraphicObjects[0];
				int node = window.SceneObjectManager.GetBClass(id).GetEngID();
				CCommandBatch drag = new CCommandBatch();
				drag.AddCommandToList(new CCommandSetNodePosition { nodeID = node, position = new Vector(5, 0, 7), EnabledBackNotification = true });
				engine.RunCommandBatch(drag);
				Assert.Equal(2, window.History.Count);
				Assert.Equal(5, data.Position.X);
				Assert.True(window.History.Undo());
				Assert.Equal(0, data.Position.X);
				Assert.Equal(0, engine.Scene.GetNode(node).Position.X);
				// Edit/Undo of the shell's menu undoes in the active editor.
				m_shell.Form.MainMenu.MenuItems.Cast<MenuItem>().Single(m => m.Text == "Edit").MenuItems.Cast<MenuItem>().Single(m => m.Text == "&Undo").PerformClick();
				Assert.False(window.SceneObjectManager.Contains(id));
				Assert.Equal(0, bc.Data.SceneDesign.StaticGraphicObjects.Count);
				Assert.True(window.History.Redo(), "redo of the drop");
				Assert.True(window.SceneObjectManager.Contains(bc.Data.SceneDesign.StaticGraphicObjects[0].ID), "dropped again");
				Assert.True(window.History.Redo(), "redo of the move");
				Assert.Equal(5, bc.Data.SceneDesign.StaticGraphicObjects[0].Position.X);

				// The current object shows its wrapper in the Properties window; a name typed there
				// renames the object, as one more undoable action.
				StaticGraphicsObject shown = bc.Data.SceneDesign.StaticGraphicObjects[0];
				ToolWindowsServiceProvider.Instance.ShowToolWindow(typeof(ELDENIA.ADK.UI.ToolWindows.PropertyToolWindow));
				CStateServiceProvider.Instance.SetState(new ELDENIA.ADK.UI.States.Application_CurrentObject(window.SceneObjectManager.GetBClass(shown.ID)));
				Application.DoEvents();
				PropertyGrid grid = FindGrid(ELDENIA.ADK.UI.ToolWindows.PropertyToolWindow.Instance);
				PGWStaticGraphicObject wrapper = Assert.IsType<PGWStaticGraphicObject>(grid.SelectedObject);
				System.ComponentModel.TypeDescriptor.GetProperties(wrapper)["Name"].SetValue(wrapper, "Crate");
				Assert.Equal("Crate", shown.Name);
				Assert.True(window.History.Undo());
				Assert.NotEqual("Crate", shown.Name);
				window.Close();
			}
			finally
			{
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}

		/// <summary>From the shell's menu: File/New/3D makes the document of the "3D" template the open document
		/// and opens its scene window; a second New closes the first document's window; File/Close closes both.</summary>
		[Fact]
		public void FileNew3DOpensTheSceneWindowAndFileCloseClosesIt()
		{
			MenuItem file = m_shell.Form.MainMenu.MenuItems.Cast<MenuItem>().Single(m => m.Text == "File");
			MenuItem newMenu = file.MenuItems.Cast<MenuItem>().Single(m => m.Text == "New");
			Assert.Equal(0, file.MenuItems.IndexOf(newMenu));
			DataAccessPort port = CDataAccessServiceProvider.Instance.DocumentPort;
			Scene scene = null;
			for (int i = 0; i < 2; i++)
			{
				newMenu.MenuItems.Cast<MenuItem>().Single(m => m.Text == "&3D").PerformClick();
				// The scene window opens when the application is next idle, once the document is open.
				ApplicationServerServiceProvider.Instance.RunReadyTasks();
				Assert.NotSame(scene, scene = ((BCVisualization)port.DocumentRoot).Data.SceneDesign);
			}
			SceneWindow window = Assert.IsType<SceneWindow>(EditorWindowsServiceProvider.Instance.EditorWindows.Single());
			Assert.Same(scene, window.BCScene.Data);
			// The scene window's View commands show while it is open.
			MenuItem split = m_shell.Form.MainMenu.MenuItems.Cast<MenuItem>().Single(m => m.Text == "View").MenuItems.Cast<MenuItem>().Single(m => m.Text == "Spl&it View");
			MenuServiceProvider.Instance.UpdateItemState(split);
			Assert.True(split.Visible);
			// The editor explorer shows the scene window's scene root, with its folders.
			ToolWindowsServiceProvider.Instance.ShowToolWindow(typeof(EditorExplorerToolWindow));
			Application.DoEvents();
			Assert.Same(window.BCScene, EditorExplorerToolWindow.Instance.RootNode.SCReference);
			Assert.NotEmpty(EditorExplorerToolWindow.Instance.RootNode.Nodes);

			file.MenuItems.Cast<MenuItem>().Single(m => m.Text == "&Close").PerformClick();
			Assert.False(port.IsLoaded);
			Assert.Empty(EditorWindowsServiceProvider.Instance.EditorWindows);
		}

		/// <summary>The toolbox's Station dropped on the scene window adds a station, which the editor explorer
		/// shows in the Stations folder (the add notice refreshes the folder's node).</summary>
		[Fact]
		public void AStationDroppedFromTheToolboxShowsInTheEditorExplorer()
		{
			BCVisualization2 bc = (BCVisualization2)BCVisualization2.CreateDocument("3D");
			CDataAccessServiceProvider.Instance.DocumentPort.Load(bc, "/tmp/Drop.vis", "Application",
				DocumentExtensionCategory.Project, EditMode.ReadWrite, null);
			SceneWindow window = (SceneWindow)EditorWindowsServiceProvider.Instance.OpenEditor(bc.SceneDesign);
			try
			{
				ToolWindowsServiceProvider.Instance.ShowToolWindow(typeof(EditorExplorerToolWindow));
				Application.DoEvents();
				// The item as the toolbox window shows it for the scene window, dropped in the middle of the view.
				ELDENIA.ADK.UI.ToolWindows.ToolboxItem station = window.BCScene.GetToolboxGroups().SelectMany(g => g.Items).Single(i => i.Caption == "Station");
				EngineLibraryControl engine = window.GetEngineLibraryControl();
				System.Drawing.Point p = engine.PointToScreen(new System.Drawing.Point(engine.Width / 2, engine.Height / 2));
				typeof(System.Windows.Forms.Control).GetMethod("OnDragDrop", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).Invoke(engine,
					new object[] { new DragEventArgs(new DataObject(station.Data), 0, p.X, p.Y, DragDropEffects.Copy, DragDropEffects.Copy) });
				TreeNode stations = EditorExplorerToolWindow.Instance.RootNode.Nodes.Cast<TreeNode>().SelectMany(n => n.Nodes.Cast<TreeNode>()).Single(n => n.Text == "Stations");
				Assert.Equal(new[] { "Station 1" }, stations.Nodes.Cast<TreeNode>().Select(n => n.Text));
			}
			finally
			{
				window.Close();
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}

		/// <summary>A resource selected in the Editor Explorer goes with Edit/Delete, and Edit/Undo brings it back;
		/// once the document is closed, a new one's explorer makes no object of it current.</summary>
		[Fact]
		public void AResourceIsDeletedAndUndoBringsItBack()
		{
			BCVisualization2 bc = (BCVisualization2)BCVisualization2.CreateDocument("3D");
			CDataAccessServiceProvider.Instance.DocumentPort.Load(bc, "/tmp/Delete.vis", "Application",
				DocumentExtensionCategory.Project, EditMode.ReadWrite, null);
			SceneWindow window = (SceneWindow)EditorWindowsServiceProvider.Instance.OpenEditor(bc.SceneDesign);
			try
			{
				string id = BCResource.ActionAdd(window, window.BCScene, "Resource", true, Vector.Empty.Clone(), Vector.Empty, 1);
				ToolWindowsServiceProvider.Instance.ShowToolWindow(typeof(EditorExplorerToolWindow));
				EditorExplorerToolWindow.Instance.CurrentNodeID = id;
				Application.DoEvents();
				MenuItem edit = m_shell.Form.MainMenu.MenuItems.Cast<MenuItem>().Single(m => m.Text == "Edit");
				edit.MenuItems.Cast<MenuItem>().Single(m => m.Text == "&Delete").PerformClick();
				Assert.False(window.SceneObjectManager.Contains(id));
				Assert.Equal(0, bc.Data.SceneDesign.Resources.Count);
				edit.MenuItems.Cast<MenuItem>().Single(m => m.Text == "&Undo").PerformClick();
				Assert.Equal("Resource 1", bc.Data.SceneDesign.Resources[0].Name);
				window.Close();
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
				bc = (BCVisualization2)BCVisualization2.CreateDocument("3D");
				CDataAccessServiceProvider.Instance.DocumentPort.Load(bc, "/tmp/New.vis", "Application",
					DocumentExtensionCategory.Project, EditMode.ReadWrite, null);
				window = (SceneWindow)EditorWindowsServiceProvider.Instance.OpenEditor(bc.SceneDesign);
				Assert.IsType<BCSceneRoot>(((ELDENIA.ADK.UI.States.Application_CurrentObject)CStateServiceProvider.Instance
					.GetState(typeof(ELDENIA.ADK.UI.States.Application_CurrentObject))).Value);
			}
			finally
			{
				window.Close();
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}

		/// <summary>Undo of a delete brings back a storage with its line and a queue with its size.</summary>
		[Fact]
		public void UndoOfADeleteKeepsAStoragesLineAndAQueuesScale()
		{
			BCVisualization2 bc = (BCVisualization2)BCVisualization2.CreateDocument("3D");
			CDataAccessServiceProvider.Instance.DocumentPort.Load(bc, "/tmp/Undo.vis", "Application",
				DocumentExtensionCategory.Project, EditMode.ReadWrite, null);
			SceneWindow window = (SceneWindow)EditorWindowsServiceProvider.Instance.OpenEditor(bc.SceneDesign);
			try
			{
				Scene scene = bc.Data.SceneDesign;
				string storage = BCStorage.ActionAdd(window, window.BCScene, "Storage", true, new Vector(9, 0, 0), Vector.Empty, 1);
				string queue = BCQueue.ActionAdd(window, window.BCScene, "Queue", true, Vector.Empty.Clone(), Vector.Empty, 2);
				double lineX = scene.Storages[0].Line.Position.X;
				Assert.True(window.SceneObjectManager.GetBClass(storage).ActionRemove());
				Assert.True(window.SceneObjectManager.GetBClass(queue).ActionRemove());
				Assert.True(window.History.Undo());
				Assert.True(window.History.Undo());
				Assert.Equal(2, scene.Queues[0].Scale);
				Assert.Equal(lineX, scene.Storages[0].Line.Position.X);
			}
			finally
			{
				window.Close();
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}

		/// <summary>The scene's background image, changed from one library bitmap to another, is undone.</summary>
		[Fact]
		public void AChangeOfTheBackgroundImageIsUndone()
		{
			BCVisualization2 bc = (BCVisualization2)BCVisualization2.CreateDocument("3D");
			CDataAccessServiceProvider.Instance.DocumentPort.Load(bc, "/tmp/Back.vis", "Application",
				DocumentExtensionCategory.Project, EditMode.ReadWrite, null);
			SceneWindow window = (SceneWindow)EditorWindowsServiceProvider.Instance.OpenEditor(bc.SceneDesign);
			try
			{
				ResourceFile sky = bc.Data.Library.GraphicResources.Add("sky.png", ResourceType.Bitmap);
				ResourceFile floor = bc.Data.Library.GraphicResources.Add("floor.png", ResourceType.Bitmap);
				PGWSceneRoot wrapper = (PGWSceneRoot)window.BCScene.PGWObject;
				wrapper.BackImageFile = sky.Name;
				wrapper.BackImageFile = floor.Name;
				Assert.Same(floor, bc.Data.SceneDesign.BackTexture);
				Assert.True(window.History.Undo());
				Assert.Same(sky, bc.Data.SceneDesign.BackTexture);
			}
			finally
			{
				window.Close();
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}

		private static PropertyGrid FindGrid(System.Windows.Forms.Control parent)
		{
			foreach (System.Windows.Forms.Control c in parent.Controls)
			{
				PropertyGrid grid = c as PropertyGrid ?? FindGrid(c);
				if (grid != null)
					return grid;
			}
			return null;
		}
	}
}
