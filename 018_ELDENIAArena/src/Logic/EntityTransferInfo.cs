/*
	Class checks if animation replaning is slower, than logical part. 
	If it is slower, than it shows error panel.
*/
using System;

using ELDENIA.Arena.SimanDataProvider;
using ELDENIA.Arena.UI.Services.Visualization;
using ELDENIA.ADK.UI.Services;

namespace ELDENIA.Arena.Logic
{
	/// <summary>
	/// Tracks, in static state shared by all entities, whether any entity transfer animation is
	/// still running and whether rendering keeps up with the simulation clock during it.
	/// SetEndSimTime starts a tracking window, and UpdateTransferTime, called repeatedly with the
	/// current simulation time, compares elapsed machine time against the machine time the
	/// simulation should have needed. The window closes once simulation time reaches EndSimTime.
	/// </summary>
	public class EntityTransferInfo
	{
		private static double _EndSimTime = 0;

		private static bool _inTransferFlag = false;

		public static double EndSimTime{
			get{ return _EndSimTime; }
		}

		/// <summary>
		/// Resets static EndSimTime (when renewing simulation)
		/// </summary>
		public static void Reset()
		{
			_EndSimTime = 0;
		}

		private static double _lastSimTime = 0;
		private static double _InTransferSimMachineTime = 0;
		private static double _InTransferMachineTime = 0;
		private static DateTime _lastMachineTime = new DateTime();

		public static void SetEndSimTime(double simTime, double duration) //Setter method
		{
			// Restarting both accumulators here means the lag is measured only from the latest
			// transfer start; the caller invokes this only when a new transfer ends later than the
			// current EndSimTime.
			_EndSimTime = simTime + duration;
			_inTransferFlag = true;
			_lastSimTime = simTime;
			_InTransferSimMachineTime = 0;
			_InTransferMachineTime = 0;
			_lastMachineTime = DateTime.Now;
		}

		private static bool _isRenderingDiminished = false;

		public static void UpdateTransferTime(double simTime, double requestedSpeed)
		{
			if(_inTransferFlag == true && simTime >= _EndSimTime)
			{
				_inTransferFlag = false;
				
				if(_isRenderingDiminished == true)
				{
					StatusBarServiceProvider.Instance.ResetApplication();

					ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic
							.Batch.Instance.EngineControl.CancelGraphicDiminishedInfo();

					_isRenderingDiminished = false;
				}
			} else if(_inTransferFlag == true )
			{
				
				
				double simPassed = simTime - _lastSimTime;

				DateTime now = DateTime.Now;
				_InTransferMachineTime += now.Subtract(_lastMachineTime).TotalSeconds;
				// Simulated seconds are scaled to expected machine seconds, e.g. 2 sim seconds at
				// speed 10 give 0.2 s; if 1.0 s really passed, the lag is 0.8.
				_InTransferSimMachineTime += simPassed/requestedSpeed;
				_lastMachineTime = now;
				_lastSimTime = simTime;
				
				// A lag over half a second while the engine is running counts as diminished
				// rendering.
				if(_InTransferMachineTime - _InTransferSimMachineTime > 0.5
					&& ArenaServiceProvider.Instance.Engine != null
					&& ArenaServiceProvider.Instance.Engine.RunMode == RunMode.Running)
				{
					ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic
						.Batch.Instance.EngineControl.ShowSlowInfo(
						ELDENIA.Arena.UI.Visualization.VisualizationRenderingLogic.Batch.Instance);

					StatusBarServiceProvider.Instance.ApplicationPanel.Text =
						"Rendering performance diminished.  " +
						"Decrease the Speed Factor to improve visualization.";

					_isRenderingDiminished = true;

					return;
				}
				// Once back within the threshold, only the status bar text is reset; the engine
				// notice is cancelled at transfer end.
				if(_isRenderingDiminished == true)
				{
					StatusBarServiceProvider.Instance.ResetApplication();

					_isRenderingDiminished = false;
				}
							
			}
			
		}

		public static bool InTransfer{ get{ return _inTransferFlag;} }
	}
}
