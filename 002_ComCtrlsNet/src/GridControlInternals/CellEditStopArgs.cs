using System;
using System.Windows.Forms;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// A class containing additional information that is needed in order to handle the CellEditTerm event.
	/// </summary>
	public class CellEditStopArgs : System.EventArgs
	{
		#region protected members

		protected Keys _keyData;
		protected Object _newValue;
		/// <summary>
		/// Defaults to true, so a handler must set FinishEdit to false to keep the edit session
		/// open.
		/// </summary>
		protected bool _finishEdit = true;

		#endregion

		#region c'tors

		public CellEditStopArgs(Keys keyData)
		{
			_keyData = keyData;
			_newValue = null;
		}

		/// <summary>
		/// This constructor leaves _keyData at Keys.None, so KeyCode and KeyData report no key.
		/// </summary>
		public CellEditStopArgs(Object newValue)
		{
			_newValue = newValue;
		}

		#endregion

		#region properties

		/// <summary>
		/// The key data of the key that caused the end of editing.
		/// </summary>
		public Keys KeyData
		{
			get { return _keyData; }
		}
		/// <summary>
		/// The key code of the key that caused the end of editing.
		/// </summary>
		public Keys KeyCode
		{
			get { 
				// Masks off the modifier bits, so Ctrl+Enter yields Enter; a code that is not a
				// named Keys member becomes Keys.None.
				Keys keys = (_keyData & Keys.KeyCode);
				if (!Enum.IsDefined(typeof(Keys), (int)keys))
				{
					keys = Keys.None;
				}					 
				return keys;
			}
		
		}
		/// <summary>
		/// Gets or sets a value indicating whether the current edit session should be finished.
		/// </summary>
		public bool FinishEdit
		{
			get { return _finishEdit; }
			set { _finishEdit = value; }
		}
		/// <summary>
		/// Gets or sets the new value that should be stored in the appropriate model (belonging to the cell).
		/// </summary>
		public Object NewValue
		{
			get { return _newValue; }
			set { _newValue = value; }
		}

		#endregion
	}
}
