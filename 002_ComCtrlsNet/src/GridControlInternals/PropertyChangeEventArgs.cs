/*
 * Event data naming the object affected by a property change; the constructor sets the item once,
 * and it is only read afterward.
 */
using System;

namespace ComCtrlsNet.GridControlInternals
{
	public class PropertyChangeEventArgs : System.EventArgs
	{
		#region private members

		private object _item;

		#endregion

		#region c'tors

		public PropertyChangeEventArgs(object item)
		{
			_item = item;
		}
		#endregion

		#region properties

		/// <summary>
		/// The affected object.
		/// </summary>
		public object Item
		{
			get { 
				return _item; 
			}
		}
		#endregion
	}
}
