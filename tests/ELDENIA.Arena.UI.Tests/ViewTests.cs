using System;
using System.Diagnostics;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Editors;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.RenderClasses;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.UI.ToolWindows.Visualization;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena3D.Design;
using EngineLibrary;
using Xunit;

namespace ELDENIA.Arena.UI.Tests
{
	[Collection("Shell")]
	public class ViewTests
	{
		public ViewTests(ShellFixture shell)
		{
		}

		/// <summary>The item of the shell's View menu, its state as the menu shows it.</summary>
		private static MenuItem ViewMenuItem(string text)
		{
			MenuItem view = ((Form)CServiceManager.Instance.Parent).Menu.MenuItems.Cast<MenuItem>().Single(m => m.Text == "View");
			typeof(MenuItem).GetMethod("OnPopup", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(view, new object[] { EventArgs.Empty });
			return view.MenuItems.Cast<MenuItem>().Single(m => m.Text == text);
		}

		/// <summary>Clicks an item of the shell's View menu, which must be enabled.</summary>
		private static void ViewMenu(string text)
		{
			MenuItem item = ViewMenuItem(text);
			Assert.True(item.Enabled, text);
			item.PerformClick();
		}

		/// <summary>The user moves the camera of view 0.</summary>
		private static void Turn(EngineLibraryControl engine, Vector position, Vector target)
		{
			CCommandBatch batch = new CCommandBatch();
			batch.AddCommandToList(new CCommandSetCamera { cameraIndex = 0, cameraType = engine.Scene.Cameras[0].Type, position = position, target = target });
			engine.RunCommandBatch(batch);
		}

		/// <summary>Answers the next dialog of type T that opens, and presses OK.</summary>
		private static void Answer<T>(Action<T> fill) where T : Form
		{
			Timer timer = new Timer();
			timer.Interval = 50;
			timer.Tick += delegate
			{
				T dlg = Application.OpenForms.OfType<T>().FirstOrDefault();
				if (dlg != null && dlg.Visible)
				{
					timer.Stop();
					timer.Dispose();
					fill(dlg);
					dlg.DialogResult = DialogResult.OK;
				}
			};
			timer.Start();
		}

		/// <summary>An error report (which the shell shows as a modal dialog) fails the test with its exception.</summary>
		private class ReportListener : TraceListener
		{
			public override void Write(string message) { }
			public override void WriteLine(string message) { }
			public override void WriteLine(object o)
			{
				if (o is Exception)
					throw new Exception("error report: " + o, (Exception)o);
			}
		}

		/// <summary>The View menu commands on an open scene window.</summary>
		[Fact]
		public void ViewMenuCommandsSetTheSceneWindowsViewsAndCameras()
		{
			BCVisualization2 bc = (BCVisualization2)BCVisualization2.CreateDocument("3D");
			Scene scene = bc.Data.SceneDesign;
			Station a = scene.Stations.Add();
			a.Name = "A";
			a.Position = new Vector(-20, -10, 0);
			Station b = scene.Stations.Add();
			b.Name = "B";
			b.Position = new Vector(60, 30, 0);
			CDataAccessServiceProvider.Instance.DocumentPort.Load(bc, "/tmp/Views.vis", "Application",
				DocumentExtensionCategory.Project, EditMode.ReadWrite, null);
			ReportListener listener = new ReportListener();
			Trace.Listeners.Add(listener);
			SceneWindow window = null;
			try
			{
				window = (SceneWindow)EditorWindowsServiceProvider.Instance.OpenEditor(bc.SceneDesign);
				for (int i = 0; i < 20; i++)
					Application.DoEvents();
				EngineLibraryControl engine = window.GetEngineLibraryControl();


				// Split: the ortho camera in view 0, the perspective camera in view 1; synchronized on request.
				ViewMenu("Spl&it View");
				Assert.Equal(SceneWindowDisplayType.Split, window.DisplayType);
				Assert.True(engine.Scene.SplitMode);
				Assert.Equal(CAMERA_TYPE.FREE_ORTHO_CAMERA, engine.Scene.Cameras[0].Type);
				Assert.Equal(CAMERA_TYPE.FREE_PERSPECTIVE_CAMERA, engine.Scene.Cameras[1].Type);
				ViewMenu("View S&ynchronization");
				Assert.True(engine.Scene.CamerasSynchronized);

				// Ortho, then perspective: one view with that camera.
				ViewMenu("O&rtho View");
				Assert.False(engine.Scene.SplitMode);
				Assert.Equal(CAMERA_TYPE.FREE_ORTHO_CAMERA, engine.Scene.Cameras[0].Type);
				// View All in the ortho view: over the middle of the scene (80 x 40), as wide as the view's shape
				// needs (at least the scene's width) and a fifth more; kept in the scene's ortho camera on leaving.
				ViewMenu("View &All Scene");
				double width = Convert.ToInt32(Math.Max(80, engine.Width / (engine.Height * 0.6) * 40) * 1.2);
				Assert.Equal(width, engine.Scene.Cameras[0].Width);
				ViewMenu("&Perspective View");
				Assert.Equal(width, scene.ActiveOrthoCamera.Width);
				Assert.Equal(20, scene.ActiveOrthoCamera.Target.X);
				Assert.Equal(800, scene.ActiveOrthoCamera.Position.Z);
				Assert.Equal(0, scene.ActiveOrthoCamera.Target.Z);
				Assert.Equal(CAMERA_TYPE.FREE_PERSPECTIVE_CAMERA, engine.Scene.Cameras[0].Type);

				// The user turns the camera away; Home brings it back, View All aims it at the middle of the scene.
				Turn(engine, new Vector(300, 0, 10), new Vector(300, 10, 0));
				ViewMenu("Ho&me View");
				Assert.Equal(-30, engine.Scene.Cameras[0].Position.X);
				Assert.Equal(0, engine.Scene.Cameras[0].Target.Y);
				ViewMenu("View &All Scene");
				Assert.Equal(20, engine.Scene.Cameras[0].Target.X);
				Assert.Equal(10, engine.Scene.Cameras[0].Target.Y);

				// Save view: the view is kept as a new named camera.
				Turn(engine, new Vector(5, 6, 7), new Vector(1, 2, 0));
				Answer<SaveViewDialog>(dlg => dlg.SelectedViewName = "Door");
				ViewMenu("&Save View");
				Camera door = scene.Cameras.Cast<Camera>().Single(c => c.Name == "Door");
				Assert.Equal(5, door.Position.X);
				Assert.Equal(CameraType.Perspective, door.Type);

				// Set active view: the saved camera is shown again after the view moved.
				Turn(engine, new Vector(100, 100, 100), new Vector(0, 0, 0));
				CStateServiceProvider.Instance.SetState(new ELDENIA.ADK.UI.States.Application_CurrentObject(window.SceneObjectManager.GetBClass(door.ID)));
				ViewMenu("Set Active &View");
				Assert.Equal(5, engine.Scene.Cameras[0].Position.X);
				Assert.Equal(2, engine.Scene.Cameras[0].Target.Y);

				// Camera mode, then edit mode again; walkthrough: the perspective camera walks (first person) from where it is.
				ViewMenu("&Camera Mode");
				Assert.True(ViewMenuItem("&Camera Mode").Checked);
				ViewMenu("&Edit Mode");
				Assert.True(ViewMenuItem("&Edit Mode").Checked);
				ViewMenu("&Walkthrough Mode");
				Assert.Equal(CAMERA_TYPE.CAMERA_TYPE_FIRSTPERSON, engine.Scene.Cameras[0].Type);
				Assert.Equal(5, engine.Scene.Cameras[0].Position.X);
				Application.DoEvents();
				Assert.True(ViewMenuItem("&Walkthrough Mode").Checked);
			}
			finally
			{
				if (window != null)
					window.Close();
				Trace.Listeners.Remove(listener);
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}

		/// <summary>View All on a scene with a station at -20|-10 and a queue whose line ends at 30|20 aims the
		/// perspective camera at the middle of the scene, not at the far start point of the queue's drawing.</summary>
		[Fact]
		public void ViewAllAimsAtASceneWithAQueue()
		{
			BCVisualization2 bc = (BCVisualization2)BCVisualization2.CreateDocument("3D");
			ELDENIA.Arena3D.Design.Queue queue = bc.Data.SceneDesign.Queues.Add();
			queue.Name = "Buffer";
			queue.Position = new Vector(40, 20, 0);
			queue.SetLinePoint(-1).Position.X = -10;
			Station a = bc.Data.SceneDesign.Stations.Add();
			a.Name = "A";
			a.Position = new Vector(-20, -10, 0);
			CDataAccessServiceProvider.Instance.DocumentPort.Load(bc, "/tmp/ViewAll.vis", "Application",
				DocumentExtensionCategory.Project, EditMode.ReadWrite, null);
			SceneWindow window = null;
			try
			{
				window = (SceneWindow)EditorWindowsServiceProvider.Instance.OpenEditor(bc.SceneDesign);
				for (int i = 0; i < 20; i++)
					Application.DoEvents();
				ViewMenu("View &All Scene");
				Vector target = window.GetEngineLibraryControl().Scene.Cameras[0].Target;
				Assert.Equal("5|5|0", target.ToString());
			}
			finally
			{
				if (window != null)
					window.Close();
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}

		/// <summary>With a 3D document: View/Cross References shows the references of the current object, the
		/// scene window's scene root (a virtual data class).</summary>
		[Fact]
		public void CrossReferencesShowTheSceneRoot()
		{
			BCVisualization2 bc = (BCVisualization2)BCVisualization2.CreateDocument("3D");
			CDataAccessServiceProvider.Instance.DocumentPort.Load(bc, "/tmp/XRefs.vis", "Application",
				DocumentExtensionCategory.Project, EditMode.ReadWrite, null);
			ReportListener listener = new ReportListener();
			Trace.Listeners.Add(listener);
			SceneWindow window = (SceneWindow)EditorWindowsServiceProvider.Instance.OpenEditor(bc.SceneDesign);
			ToolWindow xrefs = (ToolWindow)ViewMenuItem("Cross &References").Tag;
			try
			{
				CStateServiceProvider.Instance.SetState(new ELDENIA.ADK.UI.States.Application_CurrentObject(window.BCScene));
				ViewMenu("Cross &References");
				Assert.Equal(window.BCScene.Name, xrefs.Controls.OfType<XRefTree>().Single().Nodes.Cast<TreeNode>().Single().Text);
			}
			finally
			{
				ToolWindowsServiceProvider.Instance.HideToolWindow(xrefs);
				window.Close();
				Trace.Listeners.Remove(listener);
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}

			/// <summary>The view layout editor of the scene's ViewConfig, opened from the Explorer: a panel split
		/// in two with a camera view from the toolbox in each half, applied to the ViewConfig, from which the scene window lays out its views.</summary>
		[Fact]
		public void TheLayoutEditorSplitsAPanelWithACameraViewInEachHalf()
		{
			BCVisualization2 bc = (BCVisualization2)BCVisualization2.CreateDocument("3D");
			Scene scene = bc.Data.SceneDesign;
			Camera door = scene.Cameras.Add("Door", CameraType.Perspective);
			door.Position = new Vector(5, 6, 7);
			Camera top = scene.Cameras.Add("Top", CameraType.Ortho);
			top.Position = new Vector(10, 20, 500);
			top.Width = 60;
			CDataAccessServiceProvider.Instance.DocumentPort.Load(bc, "/tmp/Layout.vis", "Application",
				DocumentExtensionCategory.Project, EditMode.ReadWrite, null);
			ReportListener listener = new ReportListener();
			Trace.Listeners.Add(listener);
			SceneWindow window = null;
			try
			{
				window = (SceneWindow)EditorWindowsServiceProvider.Instance.OpenEditor(bc.SceneDesign);
				// The Explorer shows the scene's Views Config; a double-click opens its layout editor.
				ToolWindowsServiceProvider.Instance.ShowToolWindow(typeof(DocumentExplorerToolWindow));
				Application.DoEvents();
				TreeNode sceneNode = DocumentExplorerToolWindow.Instance.RootNode.Nodes.Cast<TreeNode>().Single(n => n.Text == "Scene Layout");
				sceneNode.Nodes.Cast<RCBase>().Single(n => n.Text == "Views Config").InvokeOnDoubleClick(null);
				SceneLayoutEditor editor = (SceneLayoutEditor)EditorWindowsServiceProvider.Instance.EditorWindows.GetEditorsByID("SceneLayout").Single();
				for (int i = 0; i < 20; i++)
					Application.DoEvents();

				// The toolbox of the editor's data: a view for each camera, and the containers.
				ToolboxGroup[] toolbox = editor.DataObject.GetContextRoot().GetToolboxGroups();
				editor.Panel.DropToolboxType((ELDENIA.ADK.UI.ToolboxType)toolbox[1].Items.Single(t => t.Caption == "Split Vertically").Data);
				editor.Panel.Panel1.DropToolboxType((ELDENIA.ADK.UI.ToolboxType)toolbox[0].Items.Single(t => t.Caption == "Door").Data);
				editor.Panel.Panel2.DropToolboxType((ELDENIA.ADK.UI.ToolboxType)toolbox[0].Items.Single(t => t.Caption == "Top").Data);
				Assert.Equal("Top", ((SceneCameraControl)editor.Panel.Panel2.Control).Properties.Camera);
				Assert.True(editor.Dirty);

				editor.ApplyChanges();
				Container split = Assert.IsType<Container>(scene.Config.Layout.Component);
				Assert.Equal(ELDENIA.Arena3D.Design.Orientation.Vertical, split.Orientation);
				Assert.Equal("<CameraID>" + top.ID + "</CameraID>", ((ELDENIA.Arena3D.Design.Control)split.Panel2.Component).PropertyBag);

				// The scene window's views follow the layout: the left half shows Door, the right half Top.
				EngineLibraryControl engine = window.GetEngineLibraryControl();
				window.SceneViewManager.SetMultiView();
				Assert.Equal(2, engine.Scene.ViewRects.Count);
				Assert.Equal(0.5, engine.Scene.ViewRects[0].right, 2);
				Assert.Equal(0.5, engine.Scene.ViewRects[1].left, 2);
				Assert.Equal(1, engine.Scene.ViewRects[1].right, 2);
				Assert.Equal(5, engine.Scene.Cameras[0].Position.X);
				Assert.Equal(CAMERA_TYPE.FREE_ORTHO_CAMERA, engine.Scene.Cameras[1].Type);
				Assert.Equal(60, engine.Scene.Cameras[1].Width);
				editor.CloseEditor(false);
			}
			finally
			{
				if (window != null)
					window.Close();
				Trace.Listeners.Remove(listener);
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}
	}
}
