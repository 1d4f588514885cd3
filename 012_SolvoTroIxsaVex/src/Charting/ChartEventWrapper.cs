/*
 * Holds eight on/off switches that decide which mouse events the chart raises: click, move, hover
 * and wheel, each for the object under the mouse and for the data marker under it. Every switch
 * starts off. The setters only store the value and fire no change event. A property grid shows the
 * switches as one expandable object.
 */
using System;
using System.ComponentModel;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Which mouse events the chart raises: chart events for the object under the mouse, marker
	/// events for the data point under it. All are off until enabled.
	/// </summary>
	[CLSCompliant(true), TypeConverter(typeof(ExpandableObjectConverter))]
	public class ChartEventWrapper : PropertyObject
	{
		/// <summary>
		/// Each field backs one property of the same name; false means the chart does not raise
		/// that event.
		/// </summary>
		internal bool propEnableChartMouseClickEvent = false;
		internal bool propEnableChartMouseMoveEvent = false;
		internal bool propEnableChartMouseHoverEvent = false;
		internal bool propEnableChartMouseWheelEvent = false;
		internal bool propEnableMarkerMouseClickEvent = false;
		internal bool propEnableMarkerMouseMoveEvent = false;
		internal bool propEnableMarkerMouseHoverEvent = false;
		internal bool propEnableMarkerMouseWheelEvent = false;

		public bool EnableChartMouseClickEvent { get{return propEnableChartMouseClickEvent;} set{propEnableChartMouseClickEvent = value;} }
		public bool EnableChartMouseMoveEvent { get{return propEnableChartMouseMoveEvent;} set{propEnableChartMouseMoveEvent = value;} }
		public bool EnableChartMouseHoverEvent { get{return propEnableChartMouseHoverEvent;} set{propEnableChartMouseHoverEvent = value;} }
		public bool EnableChartMouseWheelEvent { get{return propEnableChartMouseWheelEvent;} set{propEnableChartMouseWheelEvent = value;} }
		public bool EnableMarkerMouseClickEvent { get{return propEnableMarkerMouseClickEvent;} set{propEnableMarkerMouseClickEvent = value;} }
		public bool EnableMarkerMouseMoveEvent { get{return propEnableMarkerMouseMoveEvent;} set{propEnableMarkerMouseMoveEvent = value;} }
		public bool EnableMarkerMouseHoverEvent { get{return propEnableMarkerMouseHoverEvent;} set{propEnableMarkerMouseHoverEvent = value;} }
		public bool EnableMarkerMouseWheelEvent { get{return propEnableMarkerMouseWheelEvent;} set{propEnableMarkerMouseWheelEvent = value;} }

		/// <summary>
		/// The fixed label is what the property grid shows on the collapsed row, in place of the
		/// type name.
		/// </summary>
		public override string ToString()
		{
			return "Chart events";
		}
	}
}
