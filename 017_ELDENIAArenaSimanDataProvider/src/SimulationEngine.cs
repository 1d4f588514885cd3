/*
 * Base for engines that run a simulation. It owns a RuntimeState made for this engine and tracks
 * the run mode, which starts at Stopped. Subclasses supply Start, Stop, Pause, Close and
 * Properties, and they change mode through SetRunMode, which raises RunModeChanged only when the
 * mode actually changes. Replication changes are reported through OnRunReplicationChanged.
 */
using System;

namespace ELDENIA.Arena.SimanDataProvider
{
	public abstract class SimulationEngine : IDisposable, IRuntime
	{
		public event EventHandler RunModeChanged;
		public event Action<SimulationEngine, RunReplication> RunReplicationChanged;

		public abstract void Start();
		public abstract void Stop();
		public abstract void Pause();
		public abstract void Close();

		private RuntimeState m_state;
		private RunMode m_runMode;

		#region Constructor(s)

		public SimulationEngine() : base()
		{
			m_state = new RuntimeState(this);
			m_runMode = RunMode.Stopped;
		}

		#endregion Constructor(s)

		#region IDisposable Members

		/// <summary>
		/// Disposing only calls the subclass's Close.
		/// </summary>
		public virtual void Dispose()
		{
			Close();
		}
		#endregion IDisposable Members

		#region Properties

		public RuntimeState State
		{
			get { return m_state; }
		}

		public RunMode RunMode
		{
			get { return m_runMode; }
		}

		public abstract SimulationProperties Properties
		{
			get;
		}

		#endregion Properties

		#region Methods

		protected void SetRunMode(RunMode mode)
		{
			if (mode != m_runMode)
			{
				m_runMode = mode;
				OnRunModeChanged();
			}
		}

		protected virtual void OnRunModeChanged()
		{
			if (RunModeChanged != null)
				RunModeChanged(this, EventArgs.Empty);
		}

		protected virtual void OnRunReplicationChanged(RunReplication state)
		{
			if (RunReplicationChanged != null)
				RunReplicationChanged(this, state);
		}
		#endregion Methods
	}
}
