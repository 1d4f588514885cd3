using System;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// A class containing additional information that is needed in order to handle the CellVerifyValue event.
	/// </summary>
	public class VerifyValueArgs : System.EventArgs
	{
		#region protected members
		
		protected string _errCaption;
		protected string _errMessage;
		protected Object _newValue;

		#endregion
	
		#region c'tors
		
		/// <summary>
		/// Caption and message stay null until a handler fills them in to report a failed check.
		/// </summary>
		public VerifyValueArgs(Object newValue)
		{
			_newValue = newValue;
		}
		#endregion

		#region properties
		
		/// <summary>
		/// An error caption that describes what was the problem.
		/// </summary>
		public string ErrCaption
		{
			get{ return _errCaption; }
			set{ _errCaption = value; }
		}
		/// <summary>
		/// A detailed error message that describes what was the problem.
		/// </summary>
		public string ErrMessage
		{
			get{ return _errMessage; }
			set{ _errMessage = value; }
		}
		/// <summary>
		/// The new value that should be checked.
		/// </summary>
		public Object NewValue
		{
			get{ return _newValue; }
			set{ _newValue = value; }
		}
		#endregion
	}
}
