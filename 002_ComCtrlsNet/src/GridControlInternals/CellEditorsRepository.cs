using System;
using System.Collections;
using System.Windows.Forms;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// The open cell editors of a grid panel, by editor ID in the order they were opened. An
	/// editor added here becomes a child control of the panel; a removed one leaves it.
	/// </summary>
	public class CellEditorsRepository : IEnumerable
	{
		private GridPanel _panel;
		private ArrayList _keys = new ArrayList();
		private Hashtable _editors = new Hashtable();

		public CellEditorsRepository(GridPanel panel)
		{
			_panel = panel;
		}

		public int Count
		{
			get { return _keys.Count; }
		}

		public ICollection Values
		{
			get
			{
				ArrayList values = new ArrayList();
				foreach (string key in _keys)
					values.Add(_editors[key]);
				return values;
			}
		}

		public ICellEditor this[int index]
		{
			get { return (ICellEditor)_editors[_keys[index]]; }
		}

		public ICellEditor this[string editorID]
		{
			get { return (ICellEditor)_editors[editorID]; }
		}

		public void Add(ICellEditor editor)
		{
			if (_editors.ContainsKey(editor.EditorID))
				return;
			_keys.Add(editor.EditorID);
			_editors[editor.EditorID] = editor;
			Control c = editor as Control;
			if (c != null && c.Parent != _panel)
				_panel.Controls.Add(c);
		}

		public bool ContainsKey(string editorID)
		{
			return _editors.ContainsKey(editorID);
		}

		public void Remove(string editorID)
		{
			Control c = _editors[editorID] as Control;
			_editors.Remove(editorID);
			_keys.Remove(editorID);
			if (c != null && c.Parent == _panel)
				_panel.Controls.Remove(c);
		}

		public IEnumerator GetEnumerator()
		{
			ArrayList entries = new ArrayList();
			foreach (string key in _keys)
				entries.Add(new DictionaryEntry(key, _editors[key]));
			return entries.GetEnumerator();
		}
	}
}
