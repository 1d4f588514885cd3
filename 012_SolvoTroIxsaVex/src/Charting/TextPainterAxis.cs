using System;
using System.ComponentModel;
using System.Drawing;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Text painter for axis labels; its alignment is set by the chart and not shown in the designer.
	/// </summary>
	[CLSCompliant(true)]
	[Browsable(true)]
	[Description("Expand to see Text Options")] 
	public class TextPainterAxis : TextPainter
	{
		#region Properties

		/// <summary>
		/// Defines the horizontal alignment of the string.
		/// </summary>
		[Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]	
		public override StringAlignment HorizontalAlignment 
		{
			// Same storage as the base class, but the chart sets these values and this version
			// raises no change event.
			get { return format.Alignment; }
			set 
			{ 
				// Unlike the base setter, this does not call FireChangedEvent, so alignment
				// updates made while laying out the axis trigger no change notification.
				if (format.Alignment != value)
					format.Alignment = value;
			}
		}

		/// <summary>
		/// Defines the vertical alignment of the string.
		/// </summary>
		[Browsable(false)]
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]	
		public override StringAlignment VerticalAlignment
		{
			get { return format.LineAlignment; }
			set 
			{ 
				// No change event here either, for the same reason as the horizontal setter.
				if (format.LineAlignment != value)
					format.LineAlignment = value;
			}
		}

		#endregion
	}
}
