using System;
using System.Drawing;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// A mouse event on a marker (data point): where, which button, and which series and data point.
	/// </summary>
	[CLSCompliant(true)]
	public class MarkerMouseEventArgs : EventArgs
	{
		internal EventType propEventType = EventType.None;
		internal ButtonState propButtonState = ButtonState.None;
		internal Point propPoint = Point.Empty;
		internal MouseButtons propButton = MouseButtons.None;
		internal int propClicks = 0;
		internal int propDelta = 0;
		internal Point propGridPoint = Point.Empty;
		internal EventAxisValues propAxisValues = new EventAxisValues();
		internal SeriesDrawing propSeriesDrawing = null;
		internal int propDataPoint = -1;
		internal Point propChartSymbolPoint = Point.Empty;
		internal Point propGridSymbolPoint = Point.Empty;

		/// <summary>
		/// The series of the marker under the mouse.
		/// </summary>
		public SeriesDrawing SeriesDrawing { get{return propSeriesDrawing;} set{propSeriesDrawing = value;} }

		/// <summary>
		/// The data point of the marker under the mouse; -1 when the series shape was hit but no single point.
		/// </summary>
		public int DataPoint { get{return propDataPoint;} set{propDataPoint = value;} }

		/// <summary>
		/// The marker's symbol point in chart coordinates.
		/// </summary>
		public Point ChartSymbolPoint { get{return propChartSymbolPoint;} set{propChartSymbolPoint = value;} }

		/// <summary>
		/// The marker's symbol point in grid coordinates.
		/// </summary>
		public Point GridSymbolPoint { get{return propGridSymbolPoint;} set{propGridSymbolPoint = value;} }

		public MarkerMouseEventArgs()
		{
		}

		public MarkerMouseEventArgs(EventType type, ButtonState buttonState, Point p, MouseButtons button, int clicks, int delta)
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
