using ComCtrlsNet.GridControlInternals;
using System;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// Contains all information required for the ContextMenuPopup event.
	/// </summary>

	public class ContextMenuPopupEventArgs : System.EventArgs
	{
		#region private members

		private ContextMenuEx _contextMenu;
		private Position _cellPosition;
		
		#endregion

		#region c'tors

		public ContextMenuPopupEventArgs(ContextMenuEx contextMenu, Position cellPosition)
		{
			_contextMenu = contextMenu;
			_cellPosition = cellPosition;
		}		
		#endregion

		#region properties

		/// <summary>
		/// A ContextMenuEx object that can be filled with menu items, which should get displayed when the user pushes the context menu button.
		/// </summary>
		public ContextMenuEx ContextMenu
		{
			get {return _contextMenu;}
		}
		/// <summary>
		/// The position of the cell for which the context menu should get displayed.
		/// </summary>
		public Position cellPosition
		{
			get{return _cellPosition;}
		}	
		#endregion
	}
}
