using System;
using System.Windows.Forms;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// The data handed to a data target (IDataTargetItem.TransferData) and the transfer the user
	/// chose (copy, move, link).
	/// </summary>
	public class TransferDataDTArgs : EventArgs
	{
		private IDataObject m_data;
		private DragDropEffects m_effect;

		public TransferDataDTArgs(IDataObject data, DragDropEffects effect)
		{
			m_data = data;
			m_effect = effect;
		}

		public IDataObject Data
		{
			get { return m_data; }
		}

		public DragDropEffects Effect
		{
			get { return m_effect; }
		}

		/// <summary>
		/// The transfer the target carries out (the effect the user chose).
		/// </summary>
		public DragDropEffects TransferType
		{
			get { return m_effect; }
		}

		/// <summary>Objects the target changed; the source refreshes them.</summary>
		public object[] ObjectsToUpdate;
		/// <summary>Diagnostics of the transfer (DiagnosticLogItem), written to the output by the source.</summary>
		public ELDENIA.ADK.UI.Logging.LogItemBase[] DiagnosticLogItemList;
		/// <summary>The object the source selects after the transfer.</summary>
		public object ObjectToSelect;
	}
}
