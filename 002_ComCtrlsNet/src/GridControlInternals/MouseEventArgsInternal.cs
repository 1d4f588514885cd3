/*
 * Extends the standard WinForms mouse event data with the control-to-document matrix, so a handler
 * can map the control-space X and Y into document coordinates. Button, clicks, position and delta
 * are handed to the base class unchanged.
 */
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace ComCtrlsNet.GridControlInternals
{
	public class MouseEventArgsInternal : MouseEventArgs
	{
		#region protected members

		protected Matrix _ControlToDocumentMatrix;

		#endregion

		#region c'tors

		public MouseEventArgsInternal(MouseButtons button, int clicks, int x, int y, int delta, Matrix controlToDocumentTransformationMatrix )
			: base( button, clicks, x, y, delta )
		{
			_ControlToDocumentMatrix = controlToDocumentTransformationMatrix;
		}


		#endregion
		#region properties
		/// <summary>
		/// The transformation matrix of the current control.
		/// </summary>
		public Matrix ControlToDocumentMatrix
		{
			get { return _ControlToDocumentMatrix; }
		}

		#endregion
	}
}
