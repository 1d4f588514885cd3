using System;
using System.Collections.Generic;
using System.Windows.Forms;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;
using ELDENIA.Arena.UI.Visualization.States;
using ELDENIA.Arena.SimanDataProvider;

namespace ELDENIA.Arena.UI.Services.Visualization
{
	/// <summary>
	/// The simulation service of the package: the engine that feeds the animation (a live run on the
	/// simulation program or a playback file), whether a run is going on, and the names of the model's
	/// objects that scene objects bind to. The model's lists come from the simulation program's
	/// visualization object (list ids are SimanObjectSpace values); for a playback file, from the
	/// tables the file declares.
	/// </summary>
	[ServiceProvider(ServiceStartup.Auto, new string[] { "CStateServiceProvider" })]
	public class ArenaServiceProvider : IDisposable
	{
		private static ArenaServiceProvider m_instance;

		private SimulationEngine m_engine;
		private RunReplication m_replicationState = RunReplication.Initialized;
		private bool m_stopInProgress;

		public ArenaServiceProvider()
		{
			m_instance = this;
			SetPackageMode("Edit");
		}

		public static ArenaServiceProvider Instance
		{
			get { return m_instance; }
		}

		/// <summary>
		/// The engine of the current run; null when nothing runs. Setting a new engine closes none:
		/// the caller that started it closes it.
		/// </summary>
		public SimulationEngine Engine
		{
			get { return m_engine; }
			set
			{
				// The package goes back to "Edit" while the old engine is still reachable (its animation is
				// taken down), and to "Run" once the new one is in place.
				if (m_engine != null && value == null)
					SetPackageMode("Edit");
				if (m_engine != null)
				{
					m_engine.RunReplicationChanged -= Engine_RunReplicationChanged;
					m_engine.RunModeChanged -= Engine_RunModeChanged;
					m_engine.State.ReplicationChanged -= State_ReplicationChanged;
				}
				m_engine = value;
				m_replicationState = RunReplication.Initialized;
				if (m_engine != null)
				{
					m_engine.RunReplicationChanged += Engine_RunReplicationChanged;
					m_engine.RunModeChanged += Engine_RunModeChanged;
					m_engine.State.ReplicationChanged += State_ReplicationChanged;
					ValidateProject(ELDENIA.Arena.UI.Visualization.ProjectValidationScope.System);
					SetPackageMode("Run");
				}
			}
		}

		/// <summary>
		/// Runs the checks of the open visualization's style classes and view configuration (IProjectValidation)
		/// and shows their findings in the task list; before a run (System) they also close their editors.
		/// </summary>
		public void ValidateProject(ELDENIA.Arena.UI.Visualization.ProjectValidationScope scope)
		{
			ELDENIA.Arena.Logic.BCVisualization root = CDataAccessServiceProvider.Instance == null ? null
				: CDataAccessServiceProvider.Instance.DocumentPort.DocumentRoot as ELDENIA.Arena.Logic.BCVisualization;
			if (root == null || root.Data.SceneDesign == null)
				return;
			List<object> designs = new List<object>();
			foreach (object template in root.Data.Library.Templates)
				designs.Add(template);
			designs.Add(root.Data.SceneDesign.Config);
			List<ELDENIA.ADK.UI.Logging.TaskListItemBase> items = new List<ELDENIA.ADK.UI.Logging.TaskListItemBase>();
			foreach (object design in designs)
			{
				ELDENIA.Arena.UI.Visualization.IProjectValidation validation = design == null ? null
					: CDataAccessServiceProvider.Instance.CreateBusinessClass(design) as ELDENIA.Arena.UI.Visualization.IProjectValidation;
				if (validation == null)
					continue;
				validation.ValidateDesign(scope, ref items);
				if (scope == ELDENIA.Arena.UI.Visualization.ProjectValidationScope.System)
					validation.ValidateRuntime(ref items);
			}
			// Findings open the Task List, which is made on its first showing.
			if (items.Count > 0 && ToolWindowsServiceProvider.Instance != null)
				ToolWindowsServiceProvider.Instance.ShowToolWindow(typeof(ELDENIA.ADK.UI.ToolWindows.TaskListControl));
			ELDENIA.ADK.UI.ToolWindows.TaskListControl taskList = ELDENIA.ADK.UI.ToolWindows.TaskListControl.Instance;
			if (taskList != null && taskList.LogManager != null)
			{
				taskList.LogManager.ClearByType(typeof(ELDENIA.Arena.UI.Visualization.ValidationTaskListItem));
				taskList.LogManager.AddItemRange(items.ToArray());
			}
		}

		private static void SetPackageMode(string mode)
		{
			if (CStateServiceProvider.Instance != null)
				CStateServiceProvider.Instance.SetState(new Application_PackageMode(mode));
		}

		/// <summary>
		/// The model of a live run; null for a playback file or when nothing runs.
		/// </summary>
		public IModel Model
		{
			get
			{
				ArenaEngine engine = m_engine as ArenaEngine;
				return engine != null ? engine.Model : null;
			}
		}

		public bool IsSimulationStopInProgress
		{
			get { return m_stopInProgress; }
		}

		public bool IsSimulationStopped()
		{
			return m_engine == null || m_engine.RunMode == RunMode.Stopped;
		}

		public bool IsSimulationCompleted()
		{
			return m_engine != null && m_replicationState == RunReplication.Completed;
		}

		/// <summary>
		/// Run/Playback: animates a playback file in the scene window.
		/// </summary>
		[MenuItemServiceProviderMethod("Run/Playback", "&Playback File...", 1000, null, "Animates a playback file", Shortcut.None,
			"service.ArenaServiceProvider.IsSimulationStopped", null, null)]
		public void PlaybackWithMenuHandler(object sender, EventArgs e)
		{
			using (OpenFileDialog dlg = new OpenFileDialog())
			{
				dlg.Filter = "Playback files (*.pbf)|*.pbf|All files (*.*)|*.*";
				if (dlg.ShowDialog() == DialogResult.OK)
					StartSimulation(() => new SimanPBFInterpreter(dlg.FileName));
			}
		}

		/// <summary>
		/// Run/Go: runs the simulation program's active model and animates it.
		/// </summary>
		[MenuItemServiceProviderMethod("Run/Go", "&Go", 1100, null, "Runs the active model with its animation", Shortcut.F5,
			"service.ArenaServiceProvider.IsSimulationStopped", null, null)]
		public void GoWithMenuHandler(object sender, EventArgs e)
		{
			StartSimulation(() => new ArenaEngine(ArenaObject.Instance, ArenaObject.Instance.ActiveModel, true));
		}

		/// <summary>
		/// Hands the new engine to the package (the scene window turns to its animation) and starts it.
		/// </summary>
		public void StartSimulation(Func<SimulationEngine> createEngine)
		{
			try
			{
				Engine = createEngine();
				m_engine.Start();
			}
			catch (Exception ex)
			{
				CReports.ReportError(ex);
			}
		}

		/// <summary>
		/// The Run/End menu handler: stops the run and lets the engine go.
		/// </summary>
		[MenuItemServiceProviderMethod("Run/End", "&End", 1200, null, "Ends the run", Shortcut.None)]
		public void StopSimulationWithMenuHandler(object sender, EventArgs e)
		{
			StopEngine();
		}

		/// <summary>
		/// Ends the run without asking, when the scene window closes.
		/// </summary>
		public void KillSimulatioOnClosing()
		{
			StopEngine();
		}

		private void StopEngine()
		{
			if (m_engine == null)
				return;
			m_stopInProgress = true;
			try
			{
				SimulationEngine engine = m_engine;
				engine.Stop();
				// The animation is taken down while the engine still holds its state, then it is closed.
				Engine = null;
				engine.Close();
			}
			finally
			{
				m_stopInProgress = false;
			}
		}

		/// <summary>
		/// Names of the model's objects of one kind; empty when there is no model.
		/// </summary>
		public List<string> GetSimanObjectNameList(SimanObjectSpace space)
		{
			List<string> names = new List<string>();
			ArenaEngine arenaEngine = m_engine as ArenaEngine;
			if (arenaEngine != null)
			{
				VisualizationObject vis = arenaEngine.ArenaObject.GetVisualization(arenaEngine.Model);
				string[] list = vis.GetSimanObjects((int)space);
				if (list != null)
					names.AddRange(list);
				return names;
			}
			if (m_engine != null)
			{
				RuntimeState state = m_engine.State;
				switch (space)
				{
					case SimanObjectSpace.PicturesList:
						names.AddRange(state.Pictures.Values);
						break;
					case SimanObjectSpace.QueuesList:
						foreach (Queue q in state.Queues.Values) names.Add(q.Name);
						break;
					case SimanObjectSpace.StoragesList:
						foreach (Storage s in state.Storages.Values) names.Add(s.Name);
						break;
					case SimanObjectSpace.ResourcesList:
						foreach (Resource r in state.Resources.Values) names.Add(r.Name);
						break;
					case SimanObjectSpace.StationsList:
						foreach (Station s in state.Stations.Values) names.Add(s.Name);
						break;
				}
			}
			return names;
		}

		/// <summary>
		/// The model's objects of one kind, with their properties; empty when there is no live model.
		/// </summary>
		public IList<ISimanObject> GetSimanObjectsList(SimanObjectSpace space)
		{
			List<ISimanObject> list = new List<ISimanObject>();
			ArenaEngine arenaEngine = m_engine as ArenaEngine;
			if (arenaEngine != null)
			{
				ISimanObjects objects = arenaEngine.ArenaObject.GetVisualization(arenaEngine.Model).SimanObjects;
				int count = objects.Count((int)space);
				for (int i = 0; i < count; i++)
					list.Add(objects[(int)space, i]);
			}
			return list;
		}

		private void Engine_RunModeChanged(object sender, EventArgs e)
		{
			if (CStateServiceProvider.Instance != null)
				CStateServiceProvider.Instance.SetState(new Visualization_SimulationMode(((SimulationEngine)sender).RunMode));
		}

		private void Engine_RunReplicationChanged(SimulationEngine sender, RunReplication state)
		{
			m_replicationState = state;
		}

		/// <summary>
		/// The run's first replication binds the scene to the model: the explorers build the scene's nodes again, its
		/// objects bound or unbound and the model's unbound objects as proxies.
		/// </summary>
		private void State_ReplicationChanged(object sender, EventArgs e)
		{
			ELDENIA.Arena.Logic.BCVisualization root = CDataAccessServiceProvider.Instance == null ? null
				: CDataAccessServiceProvider.Instance.DocumentPort.DocumentRoot as ELDENIA.Arena.Logic.BCVisualization;
			if (m_engine.State.Replication == 1 && root != null && root.Data.SceneDesign != null)
				CStateServiceProvider.Instance.SetState(new ELDENIA.ADK.UI.States.DataAccess_ObjectModified(
					new ELDENIA.Arena.Logic.BCScene(root.Data.SceneDesign), ModificationType.Update));
		}

		public void Dispose()
		{
			if (m_instance == this)
				m_instance = null;
		}
	}
}
