using System.Windows.Forms;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// Mouse event of the explorer tree with the node under the mouse (null if none).
	/// </summary>
	public class ExplorerTreeMouseEventArgs : MouseEventArgs
	{
		private RenderClasses.RCBase m_node;

		public ExplorerTreeMouseEventArgs(RenderClasses.RCBase node, MouseButtons button, int clicks, int x, int y, int delta)
			: base(button, clicks, x, y, delta)
		{
			m_node = node;
		}

		public RenderClasses.RCBase Node
		{
			get { return m_node; }
		}
	}
}
