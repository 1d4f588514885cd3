using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// Data transfer objects of the application: data items are carried in a DataObject under
	/// FormatName as a DataItem array; also the effect of a drop from the allowed effects, the
	/// target's effects and the keys, and clipboard commands for plain text controls.
	/// </summary>
	public static class DtoHelper
	{
		/// <summary>
		/// Clipboard/drag format of the application's data items.
		/// </summary>
		public const string FormatName = "ELDENIA.ADK.UI.DataItems";

		// Key state bits of a drag (DragEventArgs.KeyState).
		private const int KEY_SHIFT = 4;
		private const int KEY_CTRL = 8;

		/// <summary>
		/// The effect of a drop: what both the source allows and the target accepts; Ctrl asks for
		/// a copy, Shift for a move, Ctrl+Shift for a link, else move before copy before link.
		/// </summary>
		public static DragDropEffects GetResultEffect(DragDropEffects allowedEffects, DragDropEffects targetEffects, int keyState)
		{
			DragDropEffects possible = allowedEffects & targetEffects;
			DragDropEffects wanted;
			if ((keyState & KEY_CTRL) != 0 && (keyState & KEY_SHIFT) != 0)
				wanted = DragDropEffects.Link;
			else if ((keyState & KEY_CTRL) != 0)
				wanted = DragDropEffects.Copy;
			else if ((keyState & KEY_SHIFT) != 0)
				wanted = DragDropEffects.Move;
			else
				wanted = DragDropEffects.None;
			if (wanted != DragDropEffects.None)
				return (possible & wanted) != 0 ? wanted : DragDropEffects.None;
			foreach (DragDropEffects effect in new DragDropEffects[] { DragDropEffects.Move, DragDropEffects.Copy, DragDropEffects.Link })
				if ((possible & effect) != 0)
					return effect;
			return DragDropEffects.None;
		}

		/// <summary>
		/// A data object carrying the data items of the given source items (null if none gives one).
		/// </summary>
		public static DataObject CreateDataObject(IDataSourceItem[] items)
		{
			List<DataItem> dataItems = new List<DataItem>();
			foreach (IDataSourceItem item in items)
			{
				DataItem di = item.CreateDataItem();
				if (di != null)
					dataItems.Add(di);
			}
			return dataItems.Count == 0 ? null : CreateDataObject(dataItems.ToArray());
		}

		/// <summary>
		/// A data item of a business object: its package's document, its data object and ID, its
		/// class, and the effects its source allows.
		/// </summary>
		public static DataItem CreateDataItem(ELDENIA.ADK.UI.BusinessClasses.BCBase bc)
		{
			ELDENIA.ADK.UI.Services.CDataAccessServiceProvider dasp = ELDENIA.ADK.UI.Services.CDataAccessServiceProvider.Instance;
			DataAccessPort port = dasp != null ? dasp.DocumentPort : null;
			IDataSourceItem source = bc as IDataSourceItem;
			return new DataItem(port != null ? port.DocumentPackageID : null, port != null ? port.DocumentFullName : null,
				bc.UnderlyingData, DataItemType.String, bc.ID, bc.GetType().FullName,
				source != null ? source.GetSourceEffects() : DragDropEffects.Copy);
		}

		public static DataObject CreateDataObject(DataItem[] dataItems)
		{
			DataObject result = new DataObject();
			result.SetData(FormatName, dataItems);
			return result;
		}

		/// <summary>
		/// The data items a data object carries (an empty array when it carries none).
		/// </summary>
		public static DataItem[] DataItemsFromDataObject(IDataObject data)
		{
			if (data == null || !data.GetDataPresent(FormatName))
				return new DataItem[0];
			DataItem[] items = data.GetData(FormatName) as DataItem[];
			return items != null ? items : new DataItem[0];
		}

		/// <summary>
		/// Copies the selected text of a text box to the clipboard; null for other controls.
		/// </summary>
		public static DataObject CopyFromStandardControl(Control control)
		{
			TextBoxBase tb = control as TextBoxBase;
			if (tb == null || tb.SelectionLength == 0)
				return null;
			DataObject result = new DataObject(DataFormats.Text, tb.SelectedText);
			Clipboard.SetDataObject(result, true);
			return result;
		}

		/// <summary>
		/// Copies the selected text of a text box to the clipboard and removes it.
		/// </summary>
		public static DataObject CutFromStandardControl(Control control)
		{
			DataObject result = CopyFromStandardControl(control);
			TextBoxBase tb = control as TextBoxBase;
			if (result != null && !tb.ReadOnly)
				tb.SelectedText = "";
			return result;
		}

		/// <summary>
		/// Pastes the text of a data object into a text box.
		/// </summary>
		public static void PasteToStandardControl(Control control, DataObject data)
		{
			TextBoxBase tb = control as TextBoxBase;
			if (tb != null && !tb.ReadOnly && data != null && data.GetDataPresent(DataFormats.Text))
				tb.SelectedText = (string)data.GetData(DataFormats.Text);
		}
	}
}
