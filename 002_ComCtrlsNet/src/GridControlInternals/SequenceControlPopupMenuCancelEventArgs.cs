using System.Windows.Forms;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// The class contains information about the context menu that is going to be displayed for a record or column header.
	/// </summary>
	public class SequenceControlPopupMenuCancelEventArgs
	{
		#region protected members

		protected ContextMenu _popupMenu;
		protected object _dataObj;
		/// <summary>
		/// The constructor sets it to false; handlers may set Cancel to true.
		/// </summary>
		protected bool _cancel;

		#endregion

		#region c'tors

		public SequenceControlPopupMenuCancelEventArgs(ContextMenu popupMenu, object dataObj)
		{
			_popupMenu = popupMenu;
			_dataObj = dataObj;
			_cancel = false;
		}
		#endregion

		#region properties

		/// <summary>
		/// The context menu that is going to be shown.
		/// </summary>
		public ContextMenu PopupMenu
		{
			get {return _popupMenu;}
		}
		/// <summary>
		/// The object for which the context menu should be shown.
		/// </summary>
		public object DataObject
		{
			get {return _dataObj;}
		}
		/// <summary>
		/// Returns a value that indicates whether showing the context menu is canceled.
		/// </summary>
		public bool Cancel
		{
			get {return _cancel;}
			set {_cancel = value;}
		}
		#endregion
	}
}
