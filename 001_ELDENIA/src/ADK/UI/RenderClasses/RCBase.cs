using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.ADK.UI.Services;

namespace ELDENIA.ADK.UI.RenderClasses
{
	/// <summary>
	/// The tree node of an explorer for one business object (SCReference): its text and icon
	/// come from the object, its child nodes from the object's children, sorted by the children's
	/// sorting priority and name. Nodes are found by the objects' explorer IDs.
	/// </summary>
	public class RCBase : TreeNode
	{
		private BCExplorerBase m_scReference;
		private IconDisplayFormat m_iconFormat;
		private object m_context;
		private RCNodeEditStates m_nodeEditState = RCNodeEditStates.Normal;

		public RCBase(BCExplorerBase businessClass, IconDisplayFormat iconFormat, bool withUpdateNode, object context)
		{
			m_scReference = businessClass;
			m_iconFormat = iconFormat;
			m_context = context;
			RefreshName();
			if (withUpdateNode)
				UpdateNode(true);
		}

		/// <summary>
		/// A root node that only shows a text (e.g. why the tree cannot be built).
		/// </summary>
		public static RCBase CreateEmpty(string text, IconDisplayFormat iconFormat, object context)
		{
			RCBase node = new RCBase(null, iconFormat, false, context);
			node.Text = text;
			return node;
		}

		public BCExplorerBase SCReference
		{
			get { return m_scReference; }
		}

		/// <summary>
		/// The ID of the object (null for an empty node); the package classes' ExplorerID names their explorer.
		/// </summary>
		public string ID
		{
			get { return m_scReference == null ? null : m_scReference.ID; }
		}

		public object Context
		{
			get { return m_context; }
		}

		public RCNodeEditStates NodeEditState
		{
			get { return m_nodeEditState; }
			set { m_nodeEditState = value; }
		}

		public virtual bool ExpandOnDoubleClick
		{
			get { return true; }
		}

		public bool IsRenameEnabled
		{
			get { return m_scReference != null && m_scReference.IsRenameEnabled; }
		}

		public string PrefixIconToolTip
		{
			get { return m_scReference == null ? null : m_scReference.PrefixIconToolTip; }
		}

		/// <summary>
		/// Sets the node's text and icon from the object.
		/// </summary>
		public void RefreshName()
		{
			if (m_scReference == null)
				return;
			Text = m_scReference.Name;
			GraphicsServiceProvider gsp = GraphicsServiceProvider.Instance;
			int index = gsp == null ? -1 : gsp.GetPictureIndex(m_scReference.IconKey);
			ImageIndex = index;
			SelectedImageIndex = index;
		}

		public void UpdateNode()
		{
			UpdateNode(true);
		}

		/// <summary>
		/// Refreshes the node and builds its child nodes again, with their descendants.
		/// </summary>
		public void UpdateNode(bool recursive)
		{
			UpdateNode(true, true, recursive, true);
		}

		/// <summary>
		/// Refreshes the node; refreshing the data object also builds the child nodes again.
		/// </summary>
		public void UpdateNode(bool dataObjectRefresh, bool refreshName, bool descendantsRefresh)
		{
			UpdateNode(dataObjectRefresh, refreshName, descendantsRefresh, dataObjectRefresh);
		}

		/// <summary>
		/// Refreshes the node's text and icon (dataObjectRefresh or refreshName) and, with
		/// childrenRefresh or descendantsRefresh, builds all nodes below it again. Expanded nodes
		/// stay expanded.
		/// </summary>
		public void UpdateNode(bool dataObjectRefresh, bool refreshName, bool descendantsRefresh, bool childrenRefresh)
		{
			if (dataObjectRefresh || refreshName)
				RefreshName();
			if (m_scReference == null || !(childrenRefresh || descendantsRefresh))
				return;
			string[] expanded = GetExpandedNodesIDs();
			TreeView tree = TreeView;
			if (tree is IRCTreeViewExtension)
				((IRCTreeViewExtension)tree).SuspendEvents();
			try
			{
				Nodes.Clear();
				foreach (BCExplorerBase child in SortedChildren())
				{
					RCBase node = child.GetRenderClass(m_context, m_iconFormat, false);
					Nodes.Add(node);
					// The child's own nodes too, so that it shows the sign that expands it.
					node.UpdateNode(true, true, false, true);
				}
				ExpandNodesByIDList(expanded);
			}
			finally
			{
				if (tree is IRCTreeViewExtension)
					((IRCTreeViewExtension)tree).ResumeEvents();
			}
		}

		private List<BCExplorerBase> SortedChildren()
		{
			// A business class without children may give null (the scene objects do).
			List<BCExplorerBase> children = new List<BCExplorerBase>(m_scReference.GetChildren() ?? new BCExplorerBase[0]);
			children.Sort(CompareChildren);
			return children;
		}

		private int CompareChildren(BCExplorerBase a, BCExplorerBase b)
		{
			int result = a.SortingPriority.CompareTo(b.SortingPriority);
			if (result != 0)
				return result;
			System.Collections.IComparer comparer = m_scReference.Comparer;
			return comparer != null ? comparer.Compare(a, b) : string.Compare(a.Name, b.Name, StringComparison.CurrentCultureIgnoreCase);
		}

		/// <summary>
		/// Orders the child nodes as the children are ordered.
		/// </summary>
		public void SortChildren()
		{
			List<RCBase> nodes = new List<RCBase>();
			foreach (RCBase node in Nodes)
				nodes.Add(node);
			nodes.Sort(delegate(RCBase a, RCBase b)
			{
				if (a.SCReference == null || b.SCReference == null)
					return string.Compare(a.Text, b.Text);
				return CompareChildren(a.SCReference, b.SCReference);
			});
			for (int i = 0; i < nodes.Count; i++)
				if (Nodes[i] != nodes[i])
				{
					Nodes.Remove(nodes[i]);
					Nodes.Insert(i, nodes[i]);
				}
		}

		/// <summary>
		/// This node and all nodes below it, without this node.
		/// </summary>
		public RCBase[] DescendantsList
		{
			get
			{
				List<RCBase> list = new List<RCBase>();
				AddDescendants(this, list);
				return list.ToArray();
			}
		}

		private static void AddDescendants(TreeNode node, List<RCBase> list)
		{
			foreach (TreeNode child in node.Nodes)
			{
				if (child is RCBase)
					list.Add((RCBase)child);
				AddDescendants(child, list);
			}
		}

		/// <summary>
		/// The node of that ID at or below this one (null when there is none).
		/// </summary>
		public RCBase GetNode(string id)
		{
			if (id == ID)
				return this;
			foreach (RCBase node in DescendantsList)
				if (node.ID == id)
					return node;
			return null;
		}

		/// <summary>
		/// IDs of the expanded nodes at and below this one.
		/// </summary>
		public string[] GetExpandedNodesIDs()
		{
			List<string> ids = new List<string>();
			if (IsExpanded && ID != null)
				ids.Add(ID);
			foreach (RCBase node in DescendantsList)
				if (node.IsExpanded && node.ID != null)
					ids.Add(node.ID);
			return ids.ToArray();
		}

		/// <summary>
		/// Expands the nodes whose IDs are listed.
		/// </summary>
		public void ExpandNodesByIDList(string[] ids)
		{
			if (ids == null)
				return;
			List<string> list = new List<string>(ids);
			if (list.Contains(ID))
				Expand();
			foreach (RCBase node in DescendantsList)
				if (list.Contains(node.ID))
				{
					if (node.Nodes.Count == 0)
						node.UpdateNode(false);
					node.Expand();
				}
		}

		/// <summary>
		/// Inserts a new child object; the new node is marked Inserted.
		/// </summary>
		public bool Insert(InsertInfo info)
		{
			if (m_scReference == null || !m_scReference.Insert(info))
				return false;
			UpdateNode(false);
			if (info.SelectNodeID != null)
			{
				RCBase node = GetNode(info.SelectNodeID);
				if (node != null)
					node.NodeEditState = RCNodeEditStates.Inserted;
			}
			return true;
		}

		/// <summary>
		/// Called when the node is selected.
		/// </summary>
		protected virtual void OnSelected()
		{
		}

		public void InvokeOnSelected()
		{
			OnSelected();
		}

		/// <summary>
		/// Called when the node is double-clicked: opens the object's editor, when one is registered
		/// for its data class.
		/// </summary>
		protected virtual void OnDoubleClick(object sender)
		{
			if (m_scReference != null)
				EditorWindowsServiceProvider.Instance.OpenEditor(m_scReference);
		}

		public void InvokeOnDoubleClick(object sender)
		{
			OnDoubleClick(sender);
		}
	}
}
