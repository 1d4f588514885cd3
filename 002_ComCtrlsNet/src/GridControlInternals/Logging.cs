using System;
using System.Collections;
using System.Diagnostics;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// Tracks the time between two events.
	/// </summary>
	/// <remarks>
	/// To calculate the time, define the conditional compilation symbol TIME and use the different classes methods.
	/// The method NewTime() should be called to retrieve an Id for the current interval. Pass this ID to WriteMessage() for the same event to write the elapsed time.</remarks> 	
	public class LogTime
	{
		private static Hashtable _table;
		private static int _counter;
		static LogTime()
		{
			_table = new Hashtable();
			_counter = 0;
		}
		public static int NewTime()
		{
			// Both overloads return the current counter without changing it or adding to the
			// table, so every caller gets the same id.
			return _counter;
		}
		public static int NewTime(string message)
		{
			return _counter;
		}
		/// <summary>
		/// Writes the time that elapsed since the event defined by the entry specified by Id.
		/// </summary>
		/// <param name="id">The id returned by NewTime.</param>
		/// <param name="remove">indicates whether the entry should be removed (true) or kept (false).</param>
		/// <param name="message">A message text.</param>
		[Conditional("TIME")]
		public static void WriteMessage(int id, bool remove, String message)
		{
			if (_table.ContainsKey(id))
			{
				// The stored value is unboxed as int, so it must have been put into the table as
				// an int or the cast throws.
				long startTime = (int)_table[id];
				// TickCount is in milliseconds and wraps around, so the difference is only
				// meaningful for short intervals.
				string elapsedTime = (Environment.TickCount - startTime) + "ms";
				if (remove)
					_table.Remove(id);
			}			
		}
	}


	/// <summary>
	/// Static drawing helpers for tree expand signs and link lines.
	/// </summary>
	public class ChartHelper
	{
		public ChartHelper()
		{
			
		}

		public static void DrawExpandSign(Graphics g, PointF position, bool expandSign)
		{
			// An 8x8 box with a horizontal minus line; the vertical stroke is added only when
			// expandSign is true, giving a plus.
			g.FillRectangle(Brushes.White, position.X, position.Y, 8, 8);
			g.DrawRectangle(Pens.Black, position.X, position.Y, 8, 8);
			g.DrawLine(Pens.Black, position.X + 2, position.Y + 4, position.X + 6, position.Y + 4);
			if (expandSign)
				g.DrawLine(Pens.Black, position.X + 4, position.Y + 2, position.X + 4, position.Y + 6);
		}

		public static void DrawSubitemsLink(Graphics g, bool lastItem, RectangleF rect)
		{		
			// A vertical line 6 px in from the left; for the last item it stops at mid-height, so
			// the tree line ends there.
			g.DrawLine(Pens.Gray, new Point((int)rect.Left + 6, (int)rect.Top), new Point((int)rect.Left + 6, lastItem ? (int)(rect.Top + rect.Height / 2) : (int)(rect.Top + rect.Height)));			
			// The horizontal branch runs at mid-height from the vertical line to 2 px short of the
			// right edge.
			g.DrawLine(Pens.Gray, new Point((int)rect.Left + 6, (int)(rect.Top + rect.Height/2)), new Point((int)rect.Right - 2, (int)(rect.Top + rect.Height/2)));
		}

		public static void DrawItemsLink(Graphics g, RectangleF rect)
		{
			g.DrawLine(Pens.Gray, new Point((int)rect.Left + 6, (int)rect.Top), new Point((int)rect.Left + 6, (int)(rect.Top + rect.Height)));
		}

	}
}

namespace ComCtrlsNet.GridControlInternals
{
	/// <summary>
	/// Assists in logging methods.
	/// </summary>
	/// <remarks>
	/// This class gives the possibility to log when a method is called and with which parameters. The log can then be viewed in the Output window.
	/// To enable implementation of logging in a method insert the Call of Log.WriteLine somewhere in the method (preferably at the beginning).
	/// To enable the complete logging all over the application use the conditional compilation symbol LOG.
	/// </remarks>
	internal class Log
	{
		public Log()
		{}
		/// <summary>
		/// Writes the method name dependent from a given bool value and with different parameters.
		/// </summary>
		/// <param name="obj">The current instance.</param>
		/// <param name="method">The name of the calling method.</param>
		/// <param name="isStarting">Whether the method is starting (true) or finishing (false).</param>
		/// <param name="messages">A list of additional messages that should only be written.</param>
		[Conditional("LOG")]
		public static void WriteLine(Object obj, string method, bool isStarting, params string[] messages)
		{
			// Throws if obj is null, since its type name is read.
			string msg = string.Format("{0}.{1}: {2}", obj.GetType().Name, method, isStarting ? " - Start" : " - Finish");
			if (messages != null)
				foreach (string s in messages)			
					msg = msg + ": " + s;

			Trace.WriteLine(msg);
		}
		/// <summary>
		/// Writes the method name and the parameter instances which are passed in.
		/// </summary>
		/// <param name="obj">The instance of the class that implements the method.</param>
		/// <param name="method">The name of the method.</param>
		/// <param name="messages">An array of additonal parameters that shouldb e displayed.</param>
		[Conditional("LOG")]
		public static void WriteLine(Object obj, string method, params string[] messages)
		{
			string msg = string.Format("{0}.{1}", obj.GetType().Name, method);
			if (messages != null)
				foreach (string s in messages)			
					msg = msg + ": " + s;

			Trace.WriteLine(msg);
		}

		[Conditional("LOG")]
			public static void WriteLine(int stackPos, params string[] messages)
		{
			string msg = "";

			StackTrace st = new StackTrace(true);
			// stackPos counts frames from this method, so 0 is WriteLine itself and 1 is its
			// caller.
			if (st.FrameCount >= stackPos+1)   //Muss mehr als Log als Ursprung sein !
			{
				StackFrame sf = st.GetFrame(stackPos);
				if (sf != null)
				{
					System.Reflection.MethodBase method = sf.GetMethod();
					if (method != null)
					{
						Type t = method.DeclaringType;
						if (t != null)
						{
							msg = t.FullName + "." + method.Name +  "(";
							bool firstTime = true;
							
							foreach (System.Reflection.ParameterInfo param in method.GetParameters())
							{
								if (!firstTime)
									msg += ", ";
								else
									firstTime = false;
								msg += param.ParameterType.Name;
							}
							msg +=")";
						}
					}
					// The line number is 0 when no debug symbols are available.
					msg += string.Format("(line{0})", sf.GetFileLineNumber());
				}
			}
			
			if (messages != null)
				foreach (string s in messages)			
					msg = msg + ": " + s;

			Trace.WriteLine(msg);
		}

		[Conditional("LOG")]
		public static void WriteLine(params string[] messages)
		{			
		}

		/// <summary>
		/// Traces exceptions to the Output window
		/// </summary>
		[Conditional("LOG")]
		public static void WriteLine(Exception exceptionObject)
		{
			Trace.WriteLine(exceptionObject);
		}
	}
}
