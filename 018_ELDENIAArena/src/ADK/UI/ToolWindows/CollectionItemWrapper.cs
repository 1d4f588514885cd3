using System;

namespace ELDENIA.ADK.UI.ToolWindows
{
	/// <summary>
	/// What the property grid of a CollectionEditorDlg shows for one item of the edited list.
	/// </summary>
	public class CollectionItemWrapper<T> : PGWBase
	{
		protected CollectionEditorDlg<T> m_parent;
		protected T m_item;

		public CollectionItemWrapper(CollectionEditorDlg<T> parent, T item)
			: base(null)
		{
			m_parent = parent;
			m_item = item;
		}

		[System.ComponentModel.Browsable(false)]
		public T Item
		{
			get { return m_item; }
		}

		/// <summary>
		/// Shows the item's values again in the dialog's grid and list.
		/// </summary>
		public void Refresh()
		{
			if (m_parent != null)
				m_parent.RefreshItems();
		}
	}
}
