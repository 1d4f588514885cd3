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
	}
}
