using System;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Editors;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;
using ELDENIA.Arena.Logic;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.Arena.UI.States.Visualization;
using ELDENIA.Arena.UI.ToolWindows.Visualization;
using ELDENIA.Arena.UI.Visualization;
using ELDENIA.Arena3D.Design;
using ELDENIA.Arena3D.Design.Extensions;
using Xunit;

namespace ELDENIA.Arena.UI.Tests
{
	/// <summary>Style classes, thumbnails and previews, find and validation, run from the shell's commands on an open 3D document.</summary>
	[Collection("Shell")]
	public class StyleResourceFindTests
	{
		private readonly ShellFixture m_shell;

		public StyleResourceFindTests(ShellFixture shell)
		{
			m_shell = shell;
		}

		private static SceneWindow OpenScene(out BCVisualization2 bc)
		{
			bc = (BCVisualization2)BCVisualization2.CreateDocument("3D");
			CDataAccessServiceProvider.Instance.DocumentPort.Load(bc, "/tmp/Style.vis", "Application",
				DocumentExtensionCategory.Project, EditMode.ReadWrite, null);
			SceneWindow window = (SceneWindow)EditorWindowsServiceProvider.Instance.OpenEditor(bc.SceneDesign);
			for (int i = 0; i < 20; i++)
				Application.DoEvents();
			return window;
		}

		private static void Select(ELDENIA.ADK.UI.BusinessClasses.BCBase bc)
		{
			CStateServiceProvider.Instance.SetState(new Application_CurrentObject(bc));
			Application.DoEvents();
		}

		private static void CloseAll()
		{
			for (int i = EditorWindowsServiceProvider.Instance.EditorWindows.Count - 1; i >= 0; i--)
				EditorWindowsServiceProvider.Instance.EditorWindows[i].Close();
			CDataAccessServiceProvider.Instance.DocumentPort.Close();
		}

		/// <summary>A click on the object's node in the Editor Explorer.</summary>
		private static void SelectInEditorExplorer(ELDENIA.ADK.UI.BusinessClasses.BCBase bc)
		{
			ToolWindowsServiceProvider.Instance.ShowToolWindow(typeof(EditorExplorerToolWindow));
			EditorExplorerToolWindow.Instance.CurrentNodeID = bc.ID;
			Application.DoEvents();
			Assert.Equal(bc.ID, EditorExplorerToolWindow.Instance.CurrentNodeID);
		}

		private static string WriteBox()
		{
			string path = Path.Combine(Path.GetTempPath(), "style-box-" + Guid.NewGuid().ToString("N") + ".obj");
			File.WriteAllText(path, "v 0 0 0\nv 2 0 0\nv 2 3 0\nv 0 3 1\nf 1 2 3\nf 1 3 4\n");
			return path;
		}

		/// <summary>"Edit Style Class" on an entity with the default style gives it a style class of its own
		/// and opens the style class editor; its state "Image" is split into the animation's sub-states (one group in
		/// the editor's explorer), merged back, and both undone; a sub-state gets a mesh of its own.</summary>
		[Fact]
		public void AnEntitysStyleClassIsEditedInTheStyleClassEditor()
		{
			BCVisualization2 bc;
			SceneWindow window = OpenScene(out bc);
			try
			{
				string id = BCEntityType.ActionAdd(window, window.BCScene, "Customer", true, Vector.Empty.Clone(), Vector.Empty, 1);
				Entity entity = bc.Data.SceneDesign.EntityTypes[0];
				Assert.True(entity.Template.IsDefault);
				Select(window.SceneObjectManager.GetBClass(id));
				Vis3dServiceProvider.Instance.EditStyleClass(null, EventArgs.Empty);

				GraphicStyleEditor editor = Assert.IsType<GraphicStyleEditor>(EditorWindowsServiceProvider.Instance.ActiveEditorWindow);
				Assert.False(entity.Template.IsDefault);
				Assert.Same(entity.Template, editor.DataObject.Data);
				Assert.True(Vis3dServiceProvider.Instance.IsStyleClassEditorActive);
				BCSceneNodeTemplateRoot root = editor.Root;
				BCSceneNodeState image = Assert.IsType<BCSceneNodeState>(root.GetChildren().Single());

				// Split "Image" from the state's context menu: one group "Image" of the four sub-states.
				SelectInEditorExplorer(image);
				Assert.True(Vis3dServiceProvider.Instance.IsSplitSubstatesVisible());
				Vis3dServiceProvider.Instance.SplitSubstatesHandler(null, EventArgs.Empty);
				Assert.Equal(new[] { "Image¦Queue", "Image¦Seize", "Image¦Storage", "Image¦Transfer" },
					entity.Template.States.Cast<SceneNodeState>().Select(s => s.Name).OrderBy(n => n));
				BCSceneNodeStateGroup group = Assert.IsType<BCSceneNodeStateGroup>(root.GetChildren().Single());
				Assert.Equal(4, group.GetChildren().Length);

				// "Image¦Queue" gets a mesh of its own (another mesh of the library); the merge by it keeps that mesh.
				BCSceneNodeState queue = root.AllSingleStates.Single(s => s.Data.Name == "Image¦Queue");
				SelectInEditorExplorer(queue);
				ResourceFile mesh = bc.Data.Library.GraphicResources.Cast<ResourceFile>().First(r => r.Type == ResourceType.Mesh && r.ID != queue.Data.Mesh.ResourceFileID);
				((PGWSceneNodeState)queue.PGWObject).File = mesh.Name;
				Assert.Same(mesh, queue.Data.Mesh.ResourceFile);
				Assert.True(Vis3dServiceProvider.Instance.IsMergeSubstatesVisible());
				Vis3dServiceProvider.Instance.MergeSubstatesHandler(null, EventArgs.Empty);
				SceneNodeState merged = entity.Template.States.Cast<SceneNodeState>().Single();
				Assert.Equal("Image", merged.Name);
				Assert.Same(mesh, merged.Mesh.ResourceFile);
				Assert.True(editor.History.Undo());
				Assert.Equal(4, entity.Template.States.Count);
				Assert.True(editor.History.Undo(), "undo of the mesh");
				Assert.True(editor.History.Undo(), "undo of the split");
				Assert.Equal("Image", entity.Template.States.Cast<SceneNodeState>().Single().Name);

				editor.Close();
			}
			finally
			{
				CloseAll();
			}
		}
	

		/// <summary>States of a resource's style class: the toolbox offers the built-in states not yet there, a
		/// dropped state item adds a state, Edit/Delete removes one; both are undone (the removed state comes back with
		/// its mesh).</summary>
		[Fact]
		public void AResourceStyleClassGetsAndLosesStatesWithUndo()
		{
			BCVisualization2 bc;
			SceneWindow window = OpenScene(out bc);
			try
			{
				string id = BCResource.ActionAdd(window, window.BCScene, "Teller", true, Vector.Empty.Clone(), Vector.Empty, 1);
				Select(window.SceneObjectManager.GetBClass(id));
				Vis3dServiceProvider.Instance.EditStyleClass(null, EventArgs.Empty);
				GraphicStyleEditor editor = Assert.IsType<GraphicStyleEditor>(EditorWindowsServiceProvider.Instance.ActiveEditorWindow);
				SceneNodeTemplate style = editor.DataObject.Data;
				ToolWindowsServiceProvider.Instance.ShowToolWindow(typeof(ELDENIA.ADK.UI.ToolWindows.ToolboxTW));
				Func<string[]> toolbox = () => editor.Root.GetToolboxGroups().Single().Items.Select(i => i.Caption).ToArray();
				Assert.Equal(new[] { "User Defined State" }, toolbox());

				editor.DropToolboxType(new ToolboxType("ResourceUserDefined", 100, 20));
				Assert.Equal(new[] { "Idle", "Busy", "Inactive", "Failed", "User Defined" }, style.States.Cast<SceneNodeState>().Select(s => s.Name));

				BCSceneNodeState busy = editor.Root.AllSingleStates.Single(s => s.Data.Name == "Busy");
				string mesh = busy.Data.Mesh.ResourceFileID;
				SelectInEditorExplorer(busy);
				Vis3dServiceProvider.Instance.DeleteObject(null, EventArgs.Empty);
				Assert.Null(style.States.GetByArenaName<SceneNodeState>("Busy"));
				Assert.Equal(new[] { "Busy State", "User Defined State" }, toolbox());

				Assert.True(editor.History.Undo());
				Assert.Equal(mesh, style.States.GetByArenaName<SceneNodeState>("Busy").Mesh.ResourceFileID);
				Assert.True(editor.History.Undo());
				Assert.Null(style.States.GetByArenaName<SceneNodeState>("User Defined"));
			}
			finally
			{
				CloseAll();
			}
		}

		/// <summary>View/Find Object in Scene selects the current explorer object in the scene window; View/Open Link
		/// on its style class link opens the style class editor; the validation before a run puts the style class's
		/// findings and the view configuration's into the Task List and closes the style class editor.</summary>
		[Fact]
		public void AnObjectIsFoundInTheSceneItsStyleOpenedAndTheProjectValidated()
		{
			BCVisualization2 bc;
			SceneWindow window = OpenScene(out bc);
			try
			{
				string id = BCEntityType.ActionAdd(window, window.BCScene, "Clerk", true, Vector.Empty.Clone(), Vector.Empty, 1);
				BCSceneObjectBase clerk = window.SceneObjectManager.GetBClass(id);
				Select(clerk);
				Assert.True(Vis3dServiceProvider.Instance.IsFindInSceneCmdEnabled());
				Vis3dServiceProvider.Instance.FindInSceneHandler(null, EventArgs.Empty);
				Assert.True(clerk.Selected);

				Select(clerk.GetChildren().OfType<BCSceneNodeTemplateLink>().Single());
				Assert.True(Vis3dServiceProvider.Instance.IsOpenLinkObjectEnabled());
				Vis3dServiceProvider.Instance.OpenLinkedObject(null, EventArgs.Empty);
				GraphicStyleEditor editor = Assert.IsType<GraphicStyleEditor>(EditorWindowsServiceProvider.Instance.ActiveEditorWindow);
				string style = editor.DataObject.Data.Name;

				ArenaServiceProvider.Instance.ValidateProject(ProjectValidationScope.System);
				string[] found = ELDENIA.ADK.UI.ToolWindows.TaskListControl.Instance.LogManager.Items
					.OfType<ValidationTaskListItem>().Select(i => i.Description).ToArray();
				Assert.Equal(2, found.Length);
				Assert.Contains("State 'Image' of style class '" + style + "' uses the default mesh.", found);
				Assert.Contains("A view panel of the view layout has no camera assigned.", found);
				Assert.True(editor.IsDisposed);
			}
			finally
			{
				CloseAll();
			}
		}
	

		/// <summary>A folder's meshes and bitmaps show as thumbnails, and their previews (the snapshot maker's
		/// for a mesh) give the picture and size.</summary>
		[Fact]
		public void AFoldersGraphicFilesShowAsThumbnailsWithPreviews()
		{
			string folder = Path.Combine(Path.GetTempPath(), "style-thumbs-" + Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(folder);
			try
			{
				string box = WriteBox();
				File.Move(box, Path.Combine(folder, "box.obj"));
				using (System.Drawing.Bitmap bitmap = new System.Drawing.Bitmap(40, 30))
					bitmap.Save(Path.Combine(folder, "floor.png"), System.Drawing.Imaging.ImageFormat.Png);
				File.WriteAllText(Path.Combine(folder, "notes.txt"), "not a graphic");

				bool listed = true;
				string text;
				ThumbInfo[] thumbs;
				new ThumbnailsDirectoryPathItem(null, folder).Navigate(ref listed, out text, out thumbs);
				Assert.Equal(new[] { "box.obj", "floor.png" }, thumbs.Select(t => Path.GetFileName(t.FileId)).OrderBy(n => n));
				Assert.All(thumbs, t => Assert.Equal("E", t.Origin));

				GraphicResourceProvider provider = GraphicResourceProvider.Instance;
				PreviewInfo mesh = provider.GetPreviewInfo(Path.Combine(folder, "box.obj"), CameraViewType.Front, PreviewImageSizeType.Medium, Vector.Empty, Vector.Empty);
				Assert.Equal(ResourceType.Mesh, mesh.ResourceType);
				Assert.NotNull(mesh.Thumbnail);
				Assert.Equal(2, mesh.Size.X, 3);
				PreviewInfo picture = provider.GetPreviewInfo(Path.Combine(folder, "floor.png"), CameraViewType.Front, PreviewImageSizeType.Small, Vector.Empty, Vector.Empty);
				Assert.Equal(ResourceType.Bitmap, picture.ResourceType);
				Assert.Equal(40, picture.Size.X);
				Assert.Equal(30, picture.Size.Y);
			}
			finally
			{
				Directory.Delete(folder, true);
			}
		}

		/// <summary>A file of a kind the library does not take is refused, and left closed.</summary>
		[Fact]
		public void AFileOfAnotherKindIsRefusedAndLeftClosed()
		{
			CDataAccessServiceProvider.Instance.DocumentPort.Load(BCVisualization2.CreateDocument("3D"), "/tmp/Style.vis", "Application",
				DocumentExtensionCategory.Project, EditMode.ReadWrite, null);
			string path = Path.Combine(Path.GetTempPath(), "style-notes-" + Guid.NewGuid().ToString("N") + ".txt");
			File.WriteAllText(path, "not a graphic");
			try
			{
				Assert.Throws<Exception>(() => GraphicResourceProvider.Instance.AddFileToLibrary(path));
				using (new FileStream(path, FileMode.Open, FileAccess.ReadWrite, FileShare.None))
				{
				}
			}
			finally
			{
				File.Delete(path);
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}
	}
}
