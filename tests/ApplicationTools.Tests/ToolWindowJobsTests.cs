using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Logging;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.ToolWindows;
using Xunit;

namespace ELDENIA.ADK.UI.Tests
{
	/// <summary>
	/// The tool windows, their resources and their content, in the started shell.
	/// </summary>
	[Collection("Shell")]
	public class ToolWindowJobsTests
	{
		private readonly ShellFixture m_shell;

		public ToolWindowJobsTests(ShellFixture shell)
		{
			m_shell = shell;
		}

		private static TestDocument LoadDocument(string taskListItems)
		{
			TestDocument doc = new TestDocument { Name = "Plant", TaskListItems = taskListItems };
			doc.Add("QUEUE1", "Queue 1", "STATION1");
			doc.Add("STATION1", "Station 1");
			CDataAccessServiceProvider.Instance.DocumentPort.Load(new BCTestDocument(doc), "/tmp/Plant.doe", "Application",
				DocumentExtensionCategory.Project, EditMode.ReadWrite, null);
			return doc;
		}

		// The Task List as the selected tab of the shown main window.
		private TaskListControl ShowTaskList()
		{
			m_shell.Form.Show();
			TaskListControl taskList = (TaskListControl)ToolWindowsServiceProvider.Instance[typeof(TaskListControl)];
			taskList.ActivateTool(true);
			return taskList;
		}

		// Every registered tool window has a View menu item (with its shortcut) that shows it
		// as a tab of the main window; the item of the shown tab hides it, and its neighbour is
		// selected; development tools only with /debug.
		[Fact]
		public void ViewMenuShowsEachToolWindowAsATabAndHidesItAgain()
		{
			m_shell.Form.Show();
			Assert.Null(m_shell.ViewItem("Trace"));
			Assert.Equal(Shortcut.CtrlShiftP, m_shell.ViewItem("Properties").Shortcut);
			foreach (string text in new[] { "Properties", "Output", "Task List", "Cross References", "Toolbox" })
			{
				MenuItem item = m_shell.ViewItem(text);
				item.PerformClick();
				ToolWindow tw = (ToolWindow)item.Tag;
				Assert.True(tw.IsToolVisible);
				Assert.Same(tw, m_shell.Tabs.SelectedTab.Controls[0]);
			}
			Assert.Equal(5, m_shell.Tabs.TabPages.Count);

			MenuItem toolbox = m_shell.ViewItem("Toolbox");
			toolbox.PerformClick();
			Assert.False(((ToolWindow)toolbox.Tag).IsToolVisible);
			Assert.Equal(4, m_shell.Tabs.TabPages.Count);
			Assert.Same(m_shell.ViewItem("Cross References").Tag, m_shell.Tabs.SelectedTab.Controls[0]);
			toolbox.PerformClick();
			Assert.True(((ToolWindow)toolbox.Tag).IsToolVisible);
		}

		// The windows' strings come from the package's text table and their icons from its
		// icon library.
		[Fact]
		public void StringsAndIconsComeFromThePackageResources()
		{
			Assert.Equal("Output", ResourcesServiceProvider.Instance.GetPackageString("OutputTool.Caption"));
			Assert.Equal("Output", OutputToolWindow.Instance.Caption);
			Assert.StartsWith("Properties", PropertyToolWindow.Instance.Caption);
			Assert.True(GraphicsServiceProvider.Instance.GetPictureIndex("TaskList") >= 0);
			Assert.Equal(-1, GraphicsServiceProvider.Instance.GetPictureIndex("NoSuchIcon"));
			Assert.Equal(new System.Drawing.Size(24, 16), GraphicsServiceProvider.Instance.ImageList24x16.ImageSize);
		}

		// Properties: the current object's property wrapper (registered for its data class) is shown
		// once the opened document's post rule lets the window follow the current object; an edit
		// marks the document dirty and reports the changed property.
		[Fact]
		public void PropertiesShowTheCurrentObjectAndEditIt()
		{
			TestDocument doc = LoadDocument(null);
			try
			{
				CStateServiceProvider ssp = CStateServiceProvider.Instance;
				ssp.SetState(new Application_CurrentObject(new BCTestItem(doc.Items[0])));
				PropertyGrid grid = ShellFixture.Find<PropertyGrid>(PropertyToolWindow.Instance);
				PGWTestItem editor = Assert.IsType<PGWTestItem>(grid.SelectedObject);

				PropertyDescriptor name = TypeDescriptor.GetProperties(editor)["Name"];
				// The wrapper's property texts come from its resource file.
				Assert.Equal("Item name", name.DisplayName);
				Assert.Equal("The name of the item.", name.Description);
				name.SetValue(editor, "Queue 2");
				((IPropertyEditor)editor).OnPropertyChanged(name, null);

				Assert.Equal("Queue 2", doc.Items[0].Name);
				Assert.True(((DataAccess_Dirty)ssp.GetState(typeof(DataAccess_Dirty))).Value);
				DataAccess_ObjectModified modified = (DataAccess_ObjectModified)ssp.GetState(typeof(DataAccess_ObjectModified));
				Assert.Equal("Name", modified.ChangedProperty);
				Assert.Equal("QUEUE1", modified.Value.ID);
			}
			finally
			{
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}

		// Task List: the document-loaded rule fills the list with the document's stored tasks; a new
		// task is stored back into the document.
		[Fact]
		public void TaskListLoadsTheStoredTasksAndStoresNewOnes()
		{
			TestDocument doc = LoadDocument("<taskList><taskListItem class=\"ELDENIA.ADK.UI.Logging.UserTaskListItem\" priority=\"High\" checked=\"False\" description=\"Check the queue\" /></taskList>");
			try
			{
				ILogManager log = ((TaskListControl)ToolWindowsServiceProvider.Instance[typeof(TaskListControl)]).LogManager;
				Assert.Equal(1, log.Items.Count);
				UserTaskListItem stored = Assert.IsType<UserTaskListItem>(log.Items[0]);
				Assert.Equal("Check the queue", stored.Description);
				Assert.Equal(TaskListItemPriority.High, stored.Priority);

				log.AddItem(new UserTaskListItem("Move the station", TaskListItemPriority.Low, false));
				Assert.Contains("description=\"Move the station\"", doc.TaskListItems);
				Assert.Contains("description=\"Check the queue\"", doc.TaskListItems);
			}
			finally
			{
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}

		// Task List: a task added to a document that had none and deleted again (Delete key) is gone
		// from the document too.
		[Fact]
		public void TaskListStoresTheDeletionOfTheOnlyTask()
		{
			TestDocument doc = LoadDocument(null);
			try
			{
				TaskListControl taskList = ShowTaskList();
				taskList.LogManager.AddItem(new UserTaskListItem("Move the station", TaskListItemPriority.Normal, false));
				Assert.Contains("Move the station", doc.TaskListItems);
				ListView list = ShellFixture.Find<ListView>(taskList);
				foreach (ListViewItem item in list.Items)
					item.Selected = item.Tag is UserTaskListItem;
				typeof(Control).GetMethod("OnKeyDown", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance)
					.Invoke(list, new object[] { new KeyEventArgs(Keys.Delete) });
				Assert.DoesNotContain("Move the station", doc.TaskListItems);
			}
			finally
			{
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}

		// The row of a task in the shown Task List has its text drawn on the screen.
		[Fact]
		public void TaskListRowsShowTheirTasks()
		{
			LoadDocument(null);
			try
			{
				TaskListControl taskList = ShowTaskList();
				taskList.LogManager.AddItem(new UserTaskListItem("Move the station", TaskListItemPriority.Normal, false));
				ListView list = ShellFixture.Find<ListView>(taskList);
				// Other test runs share the display: the shell goes on top before its screen is read.
				list.TopLevelControl.BringToFront();
				list.Refresh();
				Application.DoEvents();
				Rectangle row = list.RectangleToScreen(list.Items[1].Bounds);
				int dark = 0;
				using (Bitmap image = new Bitmap(row.Width, row.Height))
				{
					using (Graphics g = Graphics.FromImage(image))
						g.CopyFromScreen(row.Location, Point.Empty, row.Size);
					for (int x = 0; x < row.Width; x++)
						for (int y = 0; y < row.Height; y++)
							if (image.GetPixel(x, y).GetBrightness() < 0.3f)
								dark++;
				}
				Assert.True(dark > 0);
			}
			finally
			{
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}

		// The task list is a drag source: the selected tasks go out as text, as copies; its Copy
		// puts the same on the clipboard.
		[Fact]
		public void TaskListDragsItsSelectedTasksAsText()
		{
			TestDocument doc = LoadDocument(null);
			try
			{
				TaskListControl taskList = ShowTaskList();
				taskList.LogManager.AddItem(new UserTaskListItem("Move the station", TaskListItemPriority.Normal, false));
				taskList.LogManager.AddItem(new UserTaskListItem("Check the queue", TaskListItemPriority.Normal, false));
				ListView list = ShellFixture.Find<ListView>(taskList);
				IDataSourceControl source = (IDataSourceControl)list;
				Assert.NotEqual(IntPtr.Zero, list.Handle);
				foreach (ListViewItem item in list.Items)
					item.Selected = false;
				Assert.Equal(DragDropEffects.None, source.GetSourceEffects());
				foreach (ListViewItem item in list.Items)
					item.Selected = item.Tag is UserTaskListItem && ((UserTaskListItem)item.Tag).Description == "Check the queue";
				Assert.Equal(DragDropEffects.Copy, source.GetSourceEffects());
				Assert.Equal("Check the queue" + Environment.NewLine, source.CreateDataObject(DragDropEffects.Copy).GetData(typeof(string)));

				// Copy of the list's context menu.
				list.Focus();
				MenuServiceProvider.Instance.OnCopyItem(taskList, EventArgs.Empty);
				Assert.Equal("Check the queue" + Environment.NewLine, Clipboard.GetText());
			}
			finally
			{
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}

		// Output: the diagnostics of the application are written into the Output window.
		[Fact]
		public void OutputShowsTheDiagnostics()
		{
			DiagnosticsService.Instance.LogItem(new ELDENIA.ADK.UI.Diagnostics.DiagnosticLogItem("Queue 1 was inserted into 'Plant'.",
				ELDENIA.ADK.UI.Diagnostics.DiagSeverity.Information, ELDENIA.ADK.UI.Diagnostics.DiagAudience.Developer));
			Assert.Contains("Queue 1 was inserted into 'Plant'.", ShellFixture.Find<TextBoxBase>(OutputToolWindow.Instance).Text);
		}

		// Cross References: the tree of the current object lists the objects that use it.
		[Fact]
		public void CrossReferencesListTheObjectsThatUseTheCurrentObject()
		{
			TestDocument doc = LoadDocument(null);
			try
			{
				m_shell.ViewItem("Cross References").PerformClick();
				CStateServiceProvider.Instance.SetState(new CrossRefs_CurrentObject(new BCTestItem(doc.Items[0])));
				XRefTree tree = ShellFixture.Find<XRefTree>(ToolWindowsServiceProvider.Instance[typeof(CrossReferencesToolControl)]);
				Assert.Equal("Queue 1", tree.Nodes[0].Text);
				Assert.Equal("Station 1", tree.Nodes[0].Nodes[0].Text);
			}
			finally
			{
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}
	}
}
