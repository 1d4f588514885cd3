using System;
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// A mouse event on the chart: where, which button, and which chart object is under the mouse.
	/// </summary>
	[CLSCompliant(true)]
	public class ChartMouseEventArgs : EventArgs
	{
		internal EventType propEventType = EventType.None;
		internal ButtonState propButtonState = ButtonState.None;
		internal Point propPoint = Point.Empty;
		internal MouseButtons propButton = MouseButtons.None;
		internal int propClicks = 0;
		internal int propDelta = 0;
		internal Point propGridPoint = Point.Empty;
		internal EventAxisValues propAxisValues = new EventAxisValues();
		internal object propSender = null;
		internal Type propSenderType = null;

		/// <summary>
		/// The chart object under the mouse (title, legend, annotation, grid, axis), or null for the chart itself.
		/// </summary>
		public object Sender { get{return propSender;} set{propSender = value;} }

		/// <summary>
		/// The type of the object under the mouse; the Chart type when Sender is null.
		/// </summary>
		public Type SenderType { get{return propSenderType;} set{propSenderType = value;} }

		public ChartMouseEventArgs()
		{
		}

		public ChartMouseEventArgs(EventType type, ButtonState buttonState, Point p, MouseButtons button, int clicks, int delta)
		{
			propEventType = type;
			propButtonState = buttonState;
			propPoint = p;
			propButton = button;
			propClicks = clicks;
			propDelta = delta;
		}

		public EventType EventType { get{return propEventType;} }
		public ButtonState ButtonState { get{return propButtonState;} }

		/// <summary>
		/// The mouse position in chart coordinates.
		/// </summary>
		public Point Point { get{return propPoint;} }
		public MouseButtons Button { get{return propButton;} }
		public int Clicks { get{return propClicks;} }
		public int Delta { get{return propDelta;} }

		/// <summary>
		/// The mouse position in grid coordinates.
		/// </summary>
		public Point GridPoint { get{return propGridPoint;} set{propGridPoint = value;} }

		/// <summary>
		/// The axis values under the mouse.
		/// </summary>
		public EventAxisValues AxisValues { get{return propAxisValues;} }
	}
}
