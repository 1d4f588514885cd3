/*
 * Checks, in the shared started shell, that a loaded document shows as the explorer's tree and
 * that navigating a task to an object's ID selects that node and makes the object current. It then
 * checks that the editor explorer shows the tree of an open editor's object. The document is
 * closed in finally, so later tests in the Shell collection start without one.
 */
using System;
using System.Windows.Forms;
using ELDENIA.ADK.UI.Logging;
using ELDENIA.ADK.UI.Navigation;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;
using ELDENIA.ADK.UI.ToolWindows;
using Xunit;

namespace ELDENIA.ADK.UI.Tests
{
	/// <summary>
	/// The explorer with a document open, and navigating to an object from a task.
	/// </summary>
	[Collection("Shell")]
	public class ExplorerJobsTests
	{
		private readonly ShellFixture m_shell;

		public ExplorerJobsTests(ShellFixture shell)
		{
			m_shell = shell;
		}

		[Fact]
		public void ExplorerShowsTheDocumentTreeAndATaskNavigatesToItsObject()
		{
			TestDocument doc = new TestDocument { Name = "Plant" };
			// QUEUE1 is used by STATION1. The explorer's child order asserted below is the order
			// of adding, because BCTestDocument builds its children from Items in sequence.
			doc.Add("QUEUE1", "Queue 1", "STATION1");
			doc.Add("STATION1", "Station 1");
			m_shell.ViewItem("Explorer").PerformClick();
			CDataAccessServiceProvider.Instance.DocumentPort.Load(new BCTestDocument(doc), "/tmp/Plant.doe", "Application",
				DocumentExtensionCategory.Project, EditMode.ReadWrite, null);
			try
			{
				DocumentExplorerToolWindow explorer = DocumentExplorerToolWindow.Instance;
				Assert.Equal("Plant", explorer.RootNode.Text);
				Assert.Equal(new[] { "Queue 1", "Station 1" }, new[] { explorer.RootNode.Nodes[0].Text, explorer.RootNode.Nodes[1].Text });

				UserTaskListItem task = new UserTaskListItem("Check the station", TaskListItemPriority.Normal, false,
					new NavigationInfo("STATION1", NavigationFailureRule.Error));
				ILogManager log = ((TaskListControl)ToolWindowsServiceProvider.Instance[typeof(TaskListControl)]).LogManager;
				Assert.True(log.NavigateItem(task));
				Assert.Equal("STATION1", explorer.CurrentNodeID);
				// Navigation both selects the explorer node and publishes the object as the
				// Application_CurrentObject state.
				Assert.Equal("STATION1", ((Application_CurrentObject)CStateServiceProvider.Instance.GetState(typeof(Application_CurrentObject))).Value.ID);

				// The editor explorer follows the active editor: the tree of the edited object's root.
				m_shell.ViewItem("Editor Explorer").PerformClick();
				// The editor is opened on QUEUE1, whose Root is the document, so the editor
				// explorer's root node takes the document's Name, "Plant".
				ELDENIA.ADK.UI.Editors.EditorWindow editor = new ELDENIA.ADK.UI.Editors.EditorWindow(EditorWindowsServiceProvider.Instance, new BCTestItem(doc.Items[0]));
				EditorWindowsServiceProvider.Instance.AddEditorWindow(editor);
				Assert.Equal("Plant", ELDENIA.ADK.UI.Editors.EditorExplorerToolWindow.Instance.RootNode.Text);
				editor.Close();
			}
			finally
			{
				CDataAccessServiceProvider.Instance.DocumentPort.Close();
			}
		}
	}
}
