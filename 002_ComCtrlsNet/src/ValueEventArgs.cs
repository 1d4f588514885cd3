/*
 * Event data holding a Range. The int constructor stores a range whose two ends both equal the
 * value, and Value reads only Value1.
 */
using System;
using System.Drawing.Design;
using System.Security.Permissions;
using System.ComponentModel.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace ComCtrlsNet
{
	public class ValueEventArgs : EventArgs
	{
		readonly Range m_range;
		
		public ValueEventArgs(int value)
		{
			this.m_range = new Range {Value1 = value, Value2 = value};
		}

		public ValueEventArgs(Range range)
		{
			this.m_range = range;
		}
		
		public int Value
		{
			get { return this.m_range.Value1; }
		}
		
		public Range Range
		{
			get { return this.m_range; }
		}
	}
}
