/*
 * Each test builds its own objects and drives the shell's service singletons or plain controls
 * directly. Being in the Shell collection makes the started shell's services available. The state
 * test records each notification as a "listener:value" string in one list, so who was called, and
 * in what order, can be asserted.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.CrossReferenceServices;
using ELDENIA.ADK.UI.Explorer;
using ELDENIA.ADK.UI.Logging;
using ELDENIA.ADK.UI.Navigation;
using ELDENIA.ADK.UI.RenderClasses;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.States;
using Xunit;

namespace ELDENIA.ADK.UI.Tests
{
	/// <summary>
	/// A state type of its own, so publishing it reaches only the subscribers of TestState and none
	/// of the shell's states.
	/// </summary>
	public class TestState : StateString
	{
		public TestState(string value) : base(value) { }
	}

	/// <summary>
	/// A tree item that accepts the application's data items as copies.
	/// </summary>
	public class BCDropTarget : BCExplorerBase, IDataTargetItem
	{
		public BCDropTarget() : base(null) { }

		public DragDropEffects GetTargetEffects(IDataObject data)
		{
			// Copy is offered only when the data carries the DtoHelper format used for application
			// data items; anything else, such as plain text, gives None.
			return data.GetDataPresent(DtoHelper.FormatName) ? DragDropEffects.Copy : DragDropEffects.None;
		}

		public void TransferData(TransferDataDTArgs tda) { }
	}

	/// <summary>
	/// The rules the tool windows rest on: state publication, drop effects, the explorer tree's
	/// drop target, cross-reference order and the task list's order and storage.
	/// </summary>
	[Collection("Shell")]
	public class RulesTests
	{
		/// <summary>
		/// xUnit makes a new test class instance per test, so this list starts empty in each test.
		/// </summary>
		private readonly List<string> m_calls = new List<string>();

		public RulesTests(ShellFixture shell)
		{
		}

		private class Listener
		{
			private readonly string m_name;
			private readonly List<string> m_calls;
			public Listener(string name, List<string> calls) { m_name = name; m_calls = calls; }
			public void OnState(StateBase state) { m_calls.Add(m_name + ":" + ((TestState)state).Value); }
		}

		[Fact]
		public void StateReachesItsSubscribersButTheIgnoredSenderAndOnlyWhileSubscribed()
		{
			CStateServiceProvider ssp = CStateServiceProvider.Instance;
			Listener a = new Listener("a", m_calls), b = new Listener("b", m_calls);
			ssp.SubscribeState(a.OnState, typeof(TestState));
			ssp.SubscribeState(b.OnState, typeof(TestState));
			TestState first = new TestState("1");
			// IgnoreSender(a) makes this publication skip listener a, so only b is recorded.
			first.IgnoreSender(a);
			ssp.SetState(first);
			Assert.Equal(new[] { "b:1" }, m_calls);
			Assert.Same(first, ssp.GetState(typeof(TestState)));

			// Subscribing with notifyCurrent hands over the current value at once.
			Listener c = new Listener("c", m_calls);
			// Subscribes by the type's name as a string; c's immediate call becomes the second
			// recorded entry.
			ssp.SubscribeState(c.OnState, "TestState", true);
			Assert.Equal("c:1", m_calls[1]);

			ssp.UnsubscribeState(b.OnState, typeof(TestState));
			ssp.UnsubscribeState(a.OnState, typeof(TestState));
			ssp.UnsubscribeState(c.OnState, typeof(TestState));
			// With all three unsubscribed, publishing "2" records nothing and the list stays at
			// two entries.
			ssp.SetState(new TestState("2"));
			Assert.Equal(2, m_calls.Count);
		}

		[Fact]
		public void DropEffectFollowsTheKeysWithinWhatSourceAndTargetAllow()
		{
			DragDropEffects all = DragDropEffects.Copy | DragDropEffects.Move | DragDropEffects.Link;
			// The third argument is a key state as in DragEventArgs.KeyState: 0 is no key, 8 is
			// Ctrl, 12 is Ctrl+Shift. With no key and everything allowed, the result is Move.
			Assert.Equal(DragDropEffects.Move, DtoHelper.GetResultEffect(all, all, 0));
			Assert.Equal(DragDropEffects.Copy, DtoHelper.GetResultEffect(all, DragDropEffects.Copy, 0));
			Assert.Equal(DragDropEffects.Copy, DtoHelper.GetResultEffect(all, all, 8));
			Assert.Equal(DragDropEffects.Link, DtoHelper.GetResultEffect(all, all, 12));
			// Source Move and target Copy share no effect, so the result is None.
			Assert.Equal(DragDropEffects.None, DtoHelper.GetResultEffect(DragDropEffects.Move, DragDropEffects.Copy, 0));
			// Ctrl asks for Copy; a target allowing only Move gives None rather than Move.
			Assert.Equal(DragDropEffects.None, DtoHelper.GetResultEffect(all, DragDropEffects.Move, 8));
		}

		[Fact]
		public void ExplorerTreeTakesADropOnlyWhereTheSelectedObjectIsATarget()
		{
			ExplorerTree tree = new ExplorerTree();
			// RCBase wraps each business object as a tree node, and the drop decision looks at the
			// selected node's business object.
			RCBase target = new RCBase(new BCDropTarget(), IconDisplayFormat.ImageList16, false, null);
			RCBase other = new RCBase(new BCTestItem(new TestItem { Id = "ITEM1", Name = "Item", UsedBy = new string[0] }), IconDisplayFormat.ImageList16, false, null);
			tree.Nodes.Add(target);
			tree.Nodes.Add(other);
			DataObject items = DtoHelper.CreateDataObject(new DataItem[0]);

			Assert.Equal(DragDropEffects.None, tree.GetTargetEffects(items));
			tree.SelectedNode = target;
			Assert.Equal(DragDropEffects.Copy, tree.GetTargetEffects(items));
			// Plain text lacks the data item format, so the selected target refuses it.
			Assert.Equal(DragDropEffects.None, tree.GetTargetEffects(new DataObject("text")));
			tree.SelectedNode = other;
			// A BCTestItem is not an IDataTargetItem, so with its node selected the same data is
			// refused.
			Assert.Equal(DragDropEffects.None, tree.GetTargetEffects(items));
		}

		private class ById : System.Collections.IComparer
		{
			/// <summary>
			/// Receives the nodes' business objects rather than the tree nodes, and orders them by
			/// ID.
			/// </summary>
			public int Compare(object x, object y) { return string.Compare(((BCBase)x).ID, ((BCBase)y).ID); }
		}

		[Fact]
		public void CrossReferencesSortByTheObjectsComparerElseByText()
		{
			TestItem a = new TestItem { Id = "ITEM_A", Name = "Beta", UsedBy = new string[0] };
			TestItem b = new TestItem { Id = "ITEM_B", Name = "Alpha", UsedBy = new string[0] };
			XRefTreeNode na = new XRefTreeNode(new TestXReferent(new BCTestItem(a)));
			XRefTreeNode nb = new XRefTreeNode(new TestXReferent(new BCTestItem(b)));
			// Without a comparer the node texts decide: "Beta" sorts after "Alpha", so A comes
			// after B.
			Assert.True(new CrossRefComparer().Compare(na, nb) > 0);
			// With ById the IDs decide instead: ITEM_A comes before ITEM_B, the reverse of the
			// text order.
			Assert.True(new CrossRefComparer(new ById()).Compare(na, nb) < 0);
			// An argument that is not a node compares as equal instead of throwing.
			Assert.Equal(0, new CrossRefComparer().Compare(na, "not a node"));
		}

		[Fact]
		public void TaskListOrdersByPriorityAndStoresItemsWithTheirLinks()
		{
			UserTaskListItem low = new UserTaskListItem("later", TaskListItemPriority.Low, true, new NavigationInfo("QUEUE1", NavigationFailureRule.Error));
			UserTaskListItem high = new UserTaskListItem("now", TaskListItemPriority.High, false);
			ListView list = new ListView();
			list.Items.Add(new ListViewItem("low") { Tag = low });
			// An item without a task in its Tag sorts ahead of the tasks, and High sorts ahead of
			// Low.
			list.Items.Add(new ListViewItem("template"));
			list.Items.Add(new ListViewItem("high") { Tag = high });
			TaskListItemComparer comparer = new TaskListItemComparer();
			Assert.True(comparer.Compare(list.Items[1], list.Items[0]) < 0);
			Assert.True(comparer.Compare(list.Items[2], list.Items[0]) < 0);

			StringWriter text = new StringWriter();
			XmlTextWriter writer = new XmlTextWriter(text);
			writer.WriteStartElement("taskList");
			low.WriteToXml(writer);
			high.WriteToXml(writer);
			writer.WriteEndElement();
			XmlTextReader reader = new XmlTextReader(new StringReader(text.ToString()));
			// Leaves the reader on the first task element for CreateFromXml.
			reader.ReadStartElement("taskList");
			TaskListItemBase[] read = TaskListItemBase.CreateFromXml(reader);
			Assert.Equal(2, read.Length);
			Assert.Equal("later", read[0].Description);
			Assert.True(read[0].Checked);
			Assert.Equal(TaskListItemPriority.Low, read[0].Priority);
			// The navigation link comes back as the same path string, and the task written without
			// a link reads back with none.
			Assert.Equal(low.NavigationInfo.GetNavigationPathString(), read[0].NavigationInfo.GetNavigationPathString());
			Assert.Null(read[1].NavigationInfo);
		}
	}
}
