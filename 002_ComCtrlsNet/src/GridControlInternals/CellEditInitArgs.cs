using System;
using System.Drawing;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// A class containing additional information that is needed in order to handle the CellEditInit event.
	/// </summary>
	public class CellEditInitArgs : System.EventArgs
	{
		#region protected members

		protected Object _initValue;
		/// <summary>
		/// Holds the typed key that started editing; which value stands for a start without a key
		/// is up to the caller.
		/// </summary>
		protected char _initKeyChar;
		protected bool _cancel;
		/// <summary>
		/// Stays Point.Empty only until the constructor assigns the given mouse position.
		/// </summary>
		protected Point _mousePosition = Point.Empty;

		#endregion

		#region c'tors

		/// <summary>
		/// The cancel flag always starts false, so editing goes ahead unless a handler sets
		/// CancelEdit.
		/// </summary>
		public CellEditInitArgs(Object initValue, Point mousePos, char initKeyChar)		
		{
			_mousePosition = mousePos;
			_initValue = initValue;
			_initKeyChar = initKeyChar;
			_cancel = false;
		}

		#endregion

		#region properties

		public Point MousePosition
		{
			get { return _mousePosition; }
		}
		/// <summary>
		/// The value that should be displayed when the editing for the appropriate cell is initiated.
		/// </summary>
		public Object InitValue
		{
			get { return _initValue; }
		}
		/// <summary>
		/// The key char that caused the editing.
		/// </summary>
		public char InitKeyChar
		{
			get { return _initKeyChar; }
		}
		/// <summary>
		/// Sets or gets a value indicating whether the editing should be canceled.
		/// </summary>
		public bool CancelEdit
		{
			get { return _cancel; }
			set { _cancel = value; }
		}
		#endregion
	}
}
