/*
 * A modal dialog that edits a list of T in place. Each change (add, remove, move or a grid edit)
 * alters m_list directly, marks the dialog dirty and reloads or refreshes the list view. Selecting
 * rows builds wrappers through CreateItemWrapper and hands them to the property grid, whose edits
 * flow back through PropertyValueChanged. Subclasses supply new items and wrappers and can change
 * the title, the columns and the row text.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using ELDENIA.ADK.UI.BusinessClasses;

namespace ELDENIA.ADK.UI.ToolWindows
{
	/// <summary>
	/// Dialog that edits a list in place: the items in a list view, the selected ones in a property
	/// grid (through wrappers), and Add/Remove/Clone/Up/Down buttons. Subclasses make the items and
	/// their wrappers; Value is the edited list, IsDirty whether anything changed.
	/// </summary>
	public abstract class CollectionEditorDlg<T> : Form, IUITypeEditorDlg
	{
		protected IPropertyEditor m_context;
		protected IList<T> m_list;

		protected ListView lvItems;
		protected System.Windows.Forms.PropertyGrid pgItem;
		protected Button btCreate;
		protected Button btRemove;
		protected Button btClone;
		protected Button btUp;
		protected Button btDown;
		protected Button btOK;
		protected Button btCancel;

		private bool m_isDirty;
		private bool m_loading;

		protected CollectionEditorDlg(IPropertyEditor context, IList<T> list)
		{
			m_context = context;
			m_list = list;
			// The controls are made before the virtual GetDialogName and GetItemsListDesign run.
			// Those overrides run before the subclass constructor body, so they cannot rely on
			// fields that body sets.
			InitializeComponent();
			Text = GetDialogName();
			lvItems.Columns.AddRange(GetItemsListDesign());
			LoadItems(0);
		}

		private void InitializeComponent()
		{
			lvItems = new ListView();
			pgItem = new System.Windows.Forms.PropertyGrid();
			btCreate = new Button();
			btRemove = new Button();
			btClone = new Button();
			btUp = new Button();
			btDown = new Button();
			btOK = new Button();
			btCancel = new Button();

			lvItems.View = View.Details;
			lvItems.FullRowSelect = true;
			lvItems.HideSelection = false;
			lvItems.MultiSelect = false;
			lvItems.Location = new Point(8, 8);
			lvItems.Size = new Size(260, 300);
			lvItems.SelectedIndexChanged += delegate { OnSelectionChanged(); };

			pgItem.Location = new Point(310, 8);
			pgItem.Size = new Size(280, 330);
			pgItem.ToolbarVisible = false;
			pgItem.PropertyValueChanged += delegate(object s, PropertyValueChangedEventArgs e) { PropertyValueChanged(e.ChangedItem.PropertyDescriptor); };

			SetButton(btUp, "Up", new Point(274, 8), delegate { OnBtUpClick(); });
			SetButton(btDown, "Down", new Point(274, 38), delegate { OnBtDownClick(); });
			SetButton(btCreate, "&Add", new Point(8, 314), delegate { OnBtCreateClick(); });
			SetButton(btRemove, "&Remove", new Point(74, 314), delegate { OnBtRemoveClick(); });
			SetButton(btClone, "&Clone", new Point(140, 314), delegate { OnBtCloneClick(); });
			btUp.Width = btDown.Width = 30;

			btOK.Text = "OK";
			btOK.DialogResult = DialogResult.OK;
			btOK.Location = new Point(434, 346);
			btCancel.Text = "Cancel";
			btCancel.DialogResult = DialogResult.Cancel;
			btCancel.Location = new Point(515, 346);

			Controls.AddRange(new Control[] { lvItems, pgItem, btCreate, btRemove, btClone, btUp, btDown, btOK, btCancel });
			AcceptButton = btOK;
			CancelButton = btCancel;
			ClientSize = new Size(600, 380);
			FormBorderStyle = FormBorderStyle.FixedDialog;
			MaximizeBox = false;
			MinimizeBox = false;
			ShowInTaskbar = false;
			StartPosition = FormStartPosition.CenterParent;
		}

		private static void SetButton(Button button, string text, Point location, EventHandler click)
		{
			button.Text = text;
			button.Location = location;
			button.Width = 60;
			button.Click += click;
		}

		#region IUITypeEditorDlg

		public bool IsDirty
		{
			get { return m_isDirty; }
			protected set { m_isDirty = value; }
		}

		public object Value
		{
			get { return m_list; }
		}

		#endregion

		protected bool AllowMultiSelect
		{
			get { return lvItems.MultiSelect; }
			set { lvItems.MultiSelect = value; }
		}

		/// <summary>
		/// Index of the first selected item; the last item's index when none is selected.
		/// </summary>
		protected int SelectedIndex
		{
			// Falls back to the last index; with an empty list this is -1.
			get { return lvItems.SelectedIndices.Count > 0 ? lvItems.SelectedIndices[0] : m_list.Count - 1; }
		}

		protected object CurrentObject
		{
			get { return pgItem.SelectedObject; }
		}

		protected virtual string GetDialogName()
		{
			return "Collection Editor";
		}

		protected abstract T CreateItem();

		protected abstract CollectionItemWrapper<T> CreateItemWrapper(T item);

		protected virtual string GetItemString(T item)
		{
			return item == null ? string.Empty : item.ToString();
		}

		protected virtual ColumnHeader[] GetItemsListDesign()
		{
			ColumnHeader item = new ColumnHeader();
			item.Text = "Item";
			item.Width = 120;
			ColumnHeader value = new ColumnHeader();
			value.Text = "Value";
			value.Width = 130;
			return new ColumnHeader[] { item, value };
		}

		/// <summary>
		/// Fills the list view from the list and selects the item at selectIndex.
		/// </summary>
		protected void LoadItems(int selectIndex)
		{
			// Clearing and refilling the list view raises SelectedIndexChanged. m_loading keeps
			// OnSelectionChanged from rebuilding the grid for each of those events, and the single
			// call at the end rebuilds it once.
			m_loading = true;
			lvItems.BeginUpdate();
			lvItems.Items.Clear();
			foreach (T item in m_list)
			{
				lvItems.Items.Add(new ListViewItem(new string[] { GetItemString(item), string.Empty }));
			}
			lvItems.EndUpdate();
			m_loading = false;
			// An index out of range, such as -1 after the last item was removed, selects nothing
			// and leaves the grid empty.
			if (selectIndex >= 0 && selectIndex < lvItems.Items.Count)
				lvItems.Items[selectIndex].Selected = true;
			OnSelectionChanged();
		}

		/// <summary>
		/// Shows the items' texts and the grid's values again.
		/// </summary>
		public void RefreshItems()
		{
			// Only the first column is rewritten, and only for as many rows as both the list and
			// the view have.
			for (int i = 0; i < m_list.Count && i < lvItems.Items.Count; i++)
				lvItems.Items[i].Text = GetItemString(m_list[i]);
			pgItem.Refresh();
		}

		private void OnSelectionChanged()
		{
			if (m_loading)
				return;
			List<object> wrappers = new List<object>();
			foreach (int index in lvItems.SelectedIndices)
				wrappers.Add(CreateItemWrapper(m_list[index]));
			pgItem.SelectedObjects = wrappers.ToArray();
			OnDisplayItemsChanged(wrappers.ToArray());
		}

		protected virtual void OnDisplayItemsChanged(object[] objectWrappers)
		{
			bool any = objectWrappers.Length > 0;
			btRemove.Enabled = any;
			btClone.Enabled = any;
		}

		protected virtual void PropertyValueChanged(PropertyDescriptor property)
		{
			IsDirty = true;
			RefreshItems();
		}

		protected virtual void OnBtCreateClick()
		{
			T item = CreateItem();
			m_list.Add(item);
			LoadItems(m_list.Count - 1);
			IsDirty = true;
		}

		protected virtual void OnBtRemoveClick()
		{
			List<int> indices = new List<int>();
			foreach (int index in lvItems.SelectedIndices)
				indices.Add(index);
			// Removing from the highest index down keeps the lower indices valid: removing 1 and 3
			// from five items removes 3 first, then 1.
			indices.Sort();
			for (int i = indices.Count - 1; i >= 0; i--)
				m_list.RemoveAt(indices[i]);
			if (indices.Count > 0)
			{
				// Selects the row now at the lowest removed index, or the new last row; removing
				// index 4 of five items selects index 3.
				LoadItems(Math.Min(indices[0], m_list.Count - 1));
				IsDirty = true;
			}
		}

		protected virtual void OnBtCloneClick()
		{
		}

		protected virtual void OnBtUpClick()
		{
			MoveSelected(-1);
		}

		protected virtual void OnBtDownClick()
		{
			MoveSelected(1);
		}

		private void MoveSelected(int step)
		{
			if (lvItems.SelectedIndices.Count == 0)
				return;
			// Only the first selected row moves. Moving row 2 down among four items takes it out
			// and inserts it at 3, and a move past either end is ignored.
			int index = lvItems.SelectedIndices[0];
			int target = index + step;
			if (target < 0 || target >= m_list.Count)
				return;
			T item = m_list[index];
			m_list.RemoveAt(index);
			m_list.Insert(target, item);
			LoadItems(target);
			IsDirty = true;
		}
	}
}
