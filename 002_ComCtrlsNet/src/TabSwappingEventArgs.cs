/*
 * Cancelable event data for swapping two tabs, holding the source and target indexes given to the
 * constructor; the inherited Cancel flag starts from the cancel argument.
 */
namespace ComCtrlsNet
{
	using System.ComponentModel;

	public class TabSwappingEventArgs : CancelEventArgs
	{
		private readonly int m_index1;
		private readonly int m_index2;

		public TabSwappingEventArgs(int index1, int index2, bool cancel) : base(cancel)
		{
			m_index1 = index1;
			m_index2 = index2;
		}

		public int IndexFrom
		{
			get
			{
				return m_index1;
			}
		}

		public int IndexTo
		{
			get
			{
				return m_index2;
			}
		}
	}
}
