/*
 * Connects a running Arena model to the simulation state. Arena status notifications drive the run
 * lifecycle: begin, replications, end and errors. Animation events arrive either through proxy
 * callbacks or from a background thread that reads them from a named memory-mapped buffer. Every
 * event is appended to State.History and replayed on the main window's thread by Simulate, but
 * only after the first replication has loaded the model tables and enabled simulation. The
 * listener thread paces time-advance events against wall-clock sync times unless real-time mode is
 * on. Any failure sets a locked fail flag, clears the queued history and posts a single forced
 * stop that runs the lifecycle steps Arena never reached.
 */
using System;
using System.Collections.Generic;
using ELDENIA.ADK.UI;
using ArenaLib;
using System.Windows.Forms;
using System.Threading;
using System.IO.MemoryMappedFiles;
using System.IO;
using System.Diagnostics;
using System.Linq;
using System.Collections;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// Start subscribes and launches the model. From then on, run mode, replication counters and
    /// fail state change only in response to Arena notifications, listener events and stop calls.
    /// </summary>
    public class ArenaEngine : SimulationEngine
    {
        /// <summary>
        /// Gates Simulate and the listener's drain wait. It is false from InitBegin until the first
        /// replication enables it, and it becomes false again after any failure.
        /// </summary>
        private bool m_simulating = false;
        /// <summary>
        /// True between a replication's begin and end. Events added while it is false are flagged
        /// as initialization events.
        /// </summary>
        private bool m_replicationRun = false;
        /// <summary>
        /// Set by SetFailState and cleared only in BeforeEngineStart. It is read and written under
        /// lock (this) because both the listener thread and the main thread touch it.
        /// </summary>
        private bool m_failState = false;
        /// <summary>
        /// Limits a run to one posted forced stop. InitBegin resets it.
        /// </summary>
        private bool m_forceSimulationStopCalled = false;
        /// <summary>
        /// Records whether the status handler and listener thread are attached. ForceSimulationStop
        /// does nothing while it is false.
        /// </summary>
        private bool m_eventsSubscribed = false;
        /// <summary>
        /// Tables are loaded at the first replication only; later replications reuse them.
        /// </summary>
        private bool m_tablesLoaded = false;
        /// <summary>
        /// Holds the model's own default-report setting. It is saved in InitBegin and restored in
        /// InitEnd, because the run suppresses the report.
        /// </summary>
        private smDefaultReportDisplayOption m_ArenaDefaultReportDisplayOption = smDefaultReportDisplayOption.smNeverDisplay;
        /// <summary>
        /// Last status passed to OnStatusChanged. ForceSimulationStop uses it to decide which end
        /// steps still have to run; RunEnd means none.
        /// </summary>
        private StatusType m_lastArenaStatus = StatusType.RunEnd;

        private ArenaObject m_arena = null;
        private IModel m_model = null;
        private VisualizationObject m_visualization = null;
        private ArenaProperties m_properties = null;
        /// <summary>
        /// Main window control. State updates and forced stops are marshalled onto its thread.
        /// </summary>
        private Control m_mainWin = null;
        private Thread m_eventListenerThread = null;

        public event ArenaStatusEventHandler StatusChanged;

        #region Properties

        /// <summary>
        /// Both arguments are required. The visualization is taken from the model, and the
        /// properties object is watched so sync times follow frame-rate changes until Dispose
        /// unhooks it.
        /// </summary>
        public ArenaEngine(ArenaObject arena, IModel model, bool enableArenaAnimation)
        {
            if (null == arena) { throw new ArgumentNullException("arena"); }
            m_arena = arena;

            if (null == model) { throw new ArgumentNullException("model"); }
            m_model = model;

            m_visualization = m_arena.GetVisualization(m_model);

            m_mainWin = CServiceManager.Instance.Parent;
            m_properties = new ArenaProperties(m_arena, m_model, m_visualization, enableArenaAnimation);
            m_properties.TimeUnitsPerFrameChanged += Properties_TimeUnitsPerFrameChanged;
        }

        /// <summary>
        /// Tears down in a fixed order and swallows every exception. The base is disposed first,
        /// then the property hook, then the references, and last the listener thread. The abort
        /// runs the listener's finally block, which closes the shared mapping and event handles.
        /// </summary>
        public override void Dispose()
        {
            try
            {
                base.Dispose();

                if (null != m_properties)
                {
                    m_properties.TimeUnitsPerFrameChanged -= Properties_TimeUnitsPerFrameChanged;
                    m_properties = null;
                }

                m_mainWin = null;
                m_model = null;
                m_visualization = null;
                m_arena = null;

                if (null != m_eventListenerThread)
                {
                    m_eventListenerThread.Abort();
                    m_eventListenerThread = null;
                }
            }
            catch { }
        }

        public ArenaObject ArenaObject { get { return m_arena; } }

        public IModel Model { get { return m_model; } }

        public override SimulationProperties Properties
        {
            get { return m_properties; }
        }

        /// <summary>
        /// Animation proxy of the visualization; its tables feed LoadTables.
        /// </summary>
        protected AnimationProxyObject Proxy
        {
            get { return m_visualization.AnimationProxy; }
        }

        #endregion

        #region Event Listener

        /// <summary>
        /// Attaches the status handler and starts the listener once per run. The flag is set in
        /// finally, so even a failed start leaves the engine marked subscribed, and a later stop
        /// still runs the teardown.
        /// </summary>
        protected void SubscribeAnimation()
        {
            try
            {
                if (!m_eventsSubscribed)
                {
                    m_arena.StatusNotification += m_arena_StatusNotification;
                    StartArenaEventListenerThread();
                }
            }
            finally
            {
                m_eventsSubscribed = true;
            }
        }

        /// <summary>
        /// Reverses SubscribeAnimation. The flag is cleared even if detaching throws, so a second
        /// call does nothing, as happens when InitEnd runs after ForceSimulationStop has already
        /// detached.
        /// </summary>
        protected void UnsubscribeAnimation()
        {
            try
            {
                if (m_eventsSubscribed)
                {
                    m_arena.StatusNotification -= m_arena_StatusNotification;
                    StopArenaEventListenerThread();
                }
            }
            finally
            {
                m_eventsSubscribed = false;
            }
        }

        protected void StartArenaEventListenerThread()
        {
            // The main window handle is attached to the visualization before the thread starts
            // reading events.
            m_visualization.AttachSimulationHandle(CServiceManager.Instance.Parent.Handle.ToInt32());

            m_eventListenerThread = new Thread(ArenaEventListenerThread);
            m_eventListenerThread.Name = "ArenaEventListenerThread";
            m_eventListenerThread.Start();
        }

        protected void StopArenaEventListenerThread()
        {
            // Detaches the window handle, then aborts the listener. The abort reaches the listener
            // as ThreadAbortException, which it rethrows without setting the fail state.
            m_visualization.DetachSimulationHandle();
            if (null != m_eventListenerThread)
            {
                m_eventListenerThread.Abort();
                m_eventListenerThread = null;
            }
        }

        /// <summary>
        /// Runs on its own thread for the whole run. Each cycle waits for the written signal,
        /// rewinds the shared view to offset 0 and parses exactly one event. Only then does it set
        /// read, so read is signalled after the buffer contents have been consumed. Processing and
        /// any pacing wait happen after that release.
        /// </summary>
        private void ArenaEventListenerThread()
        {
            MemoryMappedFile mmf = null;
            MemoryMappedViewStream s = null;
            BinaryReader r = null;
            PbkFile bf = null;
            EventWaitHandle written = null;
            EventWaitHandle read = null;

            try
            {
                // OpenExisting throws if the mapping or the events have not been created yet. The
                // exception puts the engine into the fail state.
                mmf = MemoryMappedFile.OpenExisting("ArenaSimulation.MMF");
                s = mmf.CreateViewStream();
                r = new BinaryReader(s);
                bf = new PbkBinary(r);

                written = EventWaitHandle.OpenExisting("ArenaSimulationEventWritten");
                read = EventWaitHandle.OpenExisting("ArenaSimulationEventRead");

                while (true)
                {
                    written.WaitOne();
                    // Each event is read from the beginning of the mapping. Without the rewind,
                    // the parser would continue past the previous event.
                    s.Position = 0;
                    SmEvent evt = SmEvent.ParseEvent(bf);
                    // Signalled before processing, so the pacing waits in
                    // ArenaEventListenerProcessEvent happen after the buffer has been released.
                    read.Set();
                    ArenaEventListenerProcessEvent(evt);
                }
            }
            catch (ThreadAbortException)
            {
                // An abort from stopping or disposing bypasses the generic handler below, so it
                // never sets the fail state.
                throw;
            }
            catch (Exception ex)
            {
                // Any other error ends the run, for example a mapping or event that cannot be
                // opened. The fail state is set first, then one forced stop is posted.
                Trace.WriteLine(ex);
                SetFailState();
                CallForceSimulationStop();
            }
            finally
            {
                // Handles are released in the reverse order of opening. Each may be null if
                // opening failed partway.
                if (null != read) { read.Close(); }
                if (null != written) { written.Close(); }
                if (null != bf) { bf.Close(); }
                if (null != r) { r.Close(); }
                if (null != s) { s.Close(); }
                if (null != mmf) { mmf.Dispose(); }
            }
        }

        /// <summary>
        /// Copies the proxy's model tables into State, keyed 1, 2, 3… in table order. The block
        /// order matters because later tables are built against earlier ones: links use
        /// intersections, segment sets and distance sets use stations, networks use links,
        /// conveyors use segment sets, and transporters use distance sets and networks. The casts
        /// expect fixed row layouts. A mismatch throws, and through ArenaStatusNotification it puts
        /// the engine into the fail state.
        /// </summary>
        private void LoadTables()
        {
            int i;

            i = 1;
            foreach (string pic in Proxy.PictureTable)
            {
                State.Pictures.Add(i++, pic);
            }

            i = 1;
            foreach (string qname in Proxy.QueueTable)
            {
                State.Queues.Add(i++, new Queue(qname));
            }

            i = 1;
            foreach (string sname in Proxy.StorageTable)
            {
                State.Storages.Add(i++, new Storage(sname));
            }

            i = 1;
            // Resource rows are [state count, name, custom state names or null]. Custom states are
            // numbered from 1 within each resource; for example, names {Busy, Idle} get indices 1
            // and 2.
            foreach (object[] item in Proxy.ResourceTable)
            {
                ResourceTableItem riTable = new ResourceTableItem();
                riTable.NumStates = (int)item[0];
                riTable.Name = (string)item[1];
                riTable.CustomStates = new List<ResourceState>();

                int j = 1;
                if (null != item[2])
                {
                    foreach (string stateName in (object[])item[2])
                    {
                        ResourceState state = new ResourceState();
                        state.Index = j++;
                        state.Name = stateName;
                        riTable.CustomStates.Add(state);
                    }
                }

                State.Resources.Add(i++, new Resource(riTable));
            }

            i = 1;
            foreach (string sname in Proxy.StationTable)
            {
                State.Stations.Add(i++, new Station(sname));
            }

            i = 1;
            foreach (string iName in Proxy.IntersectionTable)
            {
                State.Intersections.Add(i++, new Intersection(iName));
            }

            i = 1;
            // Link rows are [begin intersection, end intersection, name]. Each link is built
            // against the Intersections loaded just above.
            foreach (object[] item in Proxy.NetworkLinkTable)
            {
                NetworkLinkTableItem nlTable = new NetworkLinkTableItem();
                nlTable.BegIntx = (int)item[0];
                nlTable.EndIntx = (int)item[1];
                nlTable.Name = (string)item[2];

                State.NetLinks.Add(i++, new NetLink(nlTable, State.Intersections));
            }

            i = 1;
            // Segment set rows are [segment count, cyclic flag, name, segment rows or null], and
            // each segment row is [begin station, end station, length].
            foreach (object[] item in Proxy.SegmentSetTable)
            {
                SegmentSetTableItem ssTable = new SegmentSetTableItem();
                ssTable.NumSegments = (int)item[0];
                ssTable.Cyclic = (int)item[1];
                ssTable.Name = (string)item[2];
                ssTable.Segments = new List<SegmentLinkItem>();

                if (null != item[3])
                {
                    foreach (object[] segItem in (object[])item[3])
                    {
                        SegmentLinkItem seg = new SegmentLinkItem();
                        seg.BegStation = (int)segItem[0];
                        seg.EndStation = (int)segItem[1];
                        seg.Length = (int)segItem[2];
                        ssTable.Segments.Add(seg);
                    }
                }

                State.Segments.Add(i++, new SegmentSet(ssTable, State.Stations));
            }

            i = 1;
            // Network rows are [link tuple count, name, tuples or null], and each tuple is [first
            // link, last link].
            foreach (object[] item in Proxy.NetworkTable)
            {
                NetworkTableItem nTable = new NetworkTableItem();
                nTable.NumLinkTuples = (int)item[0];
                nTable.Name = (string)item[1];
                nTable.LinkTuples = new List<NetworkLinkTuple>();

                if (null != item[2])
                {
                    foreach (object[] linkItem in (object[])item[2])
                    {
                        NetworkLinkTuple link = new NetworkLinkTuple();
                        link.FirstLinkNum = (int)linkItem[0];
                        link.LastLinkNum = (int)linkItem[1];
                        nTable.LinkTuples.Add(link);
                    }
                }

                State.Networks.Add(i++, new Network(nTable, State.NetLinks));
            }

            i = 1;
            foreach (object[] item in Proxy.ConveyorTable)
            {
                ConveyorTableItem cTable = new ConveyorTableItem();
                cTable.SegmentSetNum = (int)item[0];
                cTable.Name = (string)item[1];

                State.Conveyors.Add(i++, new Conveyor(cTable, State.Segments));
            }

            i = 1;
            // Distance set rows are [distance count, name, rows or null], and each row is [begin
            // station, end station, length].
            foreach (object[] item in Proxy.DistanceSetTable)
            {
                DistanceSetTableItem dsTable = new DistanceSetTableItem();
                dsTable.NumDistances = (int)item[0];
                dsTable.Name = (string)item[1];
                dsTable.Distances = new List<DistanceSetStationInfo>();

                if (null != item[2])
                {
                    foreach (object[] dItem in (object[])item[2])
                    {
                        DistanceSetStationInfo dsInfo = new DistanceSetStationInfo();
                        dsInfo.BegStation = (int)dItem[0];
                        dsInfo.EndStation = (int)dItem[1];
                        dsInfo.Length = (int)dItem[2];
                        dsTable.Distances.Add(dsInfo);
                    }
                }

                State.DistanceSets.Add(i++, new DistanceSet(dsTable, State.Stations));
            }

            i = 1;
            // Transporter rows are [map type, map id, unit count, name]. Both the distance sets
            // and the networks are passed in.
            foreach (object[] item in Proxy.TransporterTable)
            {
                TransporterTableItem tTable = new TransporterTableItem();
                tTable.MapType = (int)item[0];
                tTable.MapId = (int)item[1];
                tTable.NumUnits = (int)item[2];
                tTable.Name = (string)item[3];

                State.Transporters.Add(i++, new Transporter(tTable, State.DistanceSets, State.Networks));
            }

            // Status expressions are keyed by the pair in the first two columns rather than by a
            // running counter; the last two columns are the strings.
            foreach (object[] item in Proxy.StatusExprTable)
            {
                StatusExprTableKey key = new StatusExprTableKey((int)item[0], (int)item[1]);
                State.StatusExpressions.Add(key, new StatusExpression((string)item[2], (string)item[3]));
            }

            i = 1;
            foreach (string eType in Proxy.EntityTypeTable)
            {
                State.EntityTypes.Add(i++, eType);
            }
        }

        /// <summary>
        /// Callable from either thread. It stops Simulate, marks the failure and drops all queued
        /// events. It uses the same lock as AddEvent, so no event is added in the middle of the
        /// clear.
        /// </summary>
        protected void SetFailState()
        {
            lock (this)
            {
                m_simulating = false;
                m_failState = true;
                State.History.Clear();
            }
        }

        protected bool CheckFailState()
        {
            lock (this)
            {
                return m_failState;
            }
        }

        /// <summary>
        /// Posts ForceSimulationStop to the main window asynchronously, so it can be called from
        /// the listener thread or from inside a main-thread handler without blocking. The flag
        /// limits it to one post per run.
        /// </summary>
        protected void CallForceSimulationStop()
        {
            if (!m_forceSimulationStopCalled)
            {
                lock (this)
                {
                    m_forceSimulationStopCalled = true;
                }
                m_mainWin.BeginInvoke(new Action(ForceSimulationStop));
            }
        }

        /// <summary>
        /// Runs only while subscribed. It detaches, ends the model, then calls the lifecycle
        /// handlers Arena did not reach, chosen from the last status. For example, a last status of
        /// RunBeginReplication falls to the default branch and runs InitEndReplication,
        /// InitEndSimulation and InitEnd, while RunEnd or RunError need nothing more. Errors are
        /// swallowed, and the run mode always ends as Stopped.
        /// </summary>
        protected void ForceSimulationStop()
        {
            if (m_eventsSubscribed)
            {
                try
                {
                    UnsubscribeAnimation();
                    Stop();

                    switch (m_lastArenaStatus)
                    {
                        case StatusType.RunBegin:
                        case StatusType.RunEndSimulation:
                            InitEnd();
                            break;
                        case StatusType.RunBeginSimulation:
                        case StatusType.RunEndReplication:
                        case StatusType.ClearSystem:
                            InitEndSimulation();
                            InitEnd();
                            break;
                        case StatusType.RunEnd:
                        case StatusType.RunError:
                            break;
                        default:
                            InitEndReplication();
                            InitEndSimulation();
                            InitEnd();
                            break;
                    }
                }
                catch { }
                finally
                {
                    m_eventsSubscribed = false;
                    SetRunMode(RunMode.Stopped);
                }
            }
        }

        #endregion

        #region Arena Event Handlers

        /// <summary>
        /// Start of a run. It suppresses Arena's default report (the setting is saved for InitEnd)
        /// and holds back event replay until tables are loaded. It also resets State and sets
        /// State.DateTimeOffset from the configured start time or from the current time.
        /// </summary>
        protected void InitBegin()
        {
            m_forceSimulationStopCalled = false;
            m_ArenaDefaultReportDisplayOption = m_model.DisplayDefaultReport;
            if (m_ArenaDefaultReportDisplayOption != smDefaultReportDisplayOption.smNeverDisplay)
            {
                m_model.DisplayDefaultReport = smDefaultReportDisplayOption.smNeverDisplay;
            }

            // Events arriving before the first replication are queued in History but not replayed
            // until EnableSimulation.
            DisableSimulation();

            m_replicationRun = false;
            m_tablesLoaded = false;

            State.Clear();

            if (!m_properties.UseCurrentStartDateTime)
            {
                State.DateTimeOffset = m_properties.StartDateTime;
            }
            else
            {
                State.DateTimeOffset = DateTime.Now;
            }

            SetRunMode(RunMode.PreRun);
        }

        protected void InitBeginSimulation()
        {
            SetRunMode(RunMode.Running);
        }

        protected void ClearSystem()
        {
            State.ClearSystem();
        }

        protected void Restart()
        {
            State.Restart();
        }

        /// <summary>
        /// Only the first replication of a run loads the tables, clears the system, enables
        /// simulation (which at once replays the events queued since InitBegin) and reports
        /// Initialized. Every replication, the first one included, then increments the replication
        /// counter.
        /// </summary>
        protected void InitBeginReplication()
        {
            m_replicationRun = true;
            if (!m_tablesLoaded)
            {
                LoadTables();
                m_tablesLoaded = true;
                ClearSystem();
                EnableSimulation();
                OnRunReplicationChanged(RunReplication.Initialized);
            }

            State.Replication = State.Replication + 1;
        }

        /// <summary>
        /// Completed is raised only when the counter equals the configured count; with three
        /// replications, only the third end raises it. Clearing m_replicationRun marks any later
        /// events as initialization events.
        /// </summary>
        protected void InitEndReplication()
        {
            OnRunReplicationChanged(RunReplication.EndReplication);

            if (State.Replication == m_properties.NumberOfReplications)
            {
                OnRunReplicationChanged(RunReplication.Completed);
            }

            m_replicationRun = false;
        }

        /// <summary>
        /// Does no work, but it is still called from the notification switch and from
        /// ForceSimulationStop.
        /// </summary>
        protected void InitEndSimulation()
        {
        }

        /// <summary>
        /// Detaches (a no-op if already detached), restores the report option saved in InitBegin
        /// and sets the run mode to Stopped.
        /// </summary>
        protected void InitEnd()
        {
            UnsubscribeAnimation();
            if (m_model.DisplayDefaultReport != m_ArenaDefaultReportDisplayOption)
            {
                m_model.DisplayDefaultReport = m_ArenaDefaultReportDisplayOption;
            }
            SetRunMode(RunMode.Stopped);
        }

        /// <summary>
        /// Recomputes the frame rate after Arena's speed changes. When the properties raise
        /// TimeUnitsPerFrameChanged, the handler below updates the sync times.
        /// </summary>
        protected void ProcessRunSpeedChange()
        {
            m_properties.RefreshTimeUnitsPerFrame();
        }

        /// <summary>
        /// Keeps the listener's pacing in step with the new frame rate.
        /// </summary>
        private void Properties_TimeUnitsPerFrameChanged(object sender, EventArgs e)
        {
            State.SyncTimes.Update();
        }

        #endregion

        #region Event Handlers

        /// <summary>
        /// Runs on the main window thread. It maps the notification code to a lifecycle step, then
        /// records and publishes it as a status. An exception sets the fail state and reports the
        /// error; the next fail-state check then posts the forced stop.
        /// </summary>
        private void ArenaStatusNotification(int nType, int nInfo, string sText)
        {
            try
            {
                // nInfo carries the event code; nType and sText are not used here.
                switch ((ArenaEventTypes)nInfo)
                {
                    case ArenaEventTypes.SYSTEM__BEGIN:
                        InitBegin();
                        break;
                    case ArenaEventTypes.SYSTEM__RUN_BEGIN_SIMULATION:
                        InitBeginSimulation();
                        break;
                    case ArenaEventTypes.SYSTEM__CLEAR_SYSTEM:
                        ClearSystem();
                        break;
                    case ArenaEventTypes.SYSTEM__RUN_BEGIN_REPLICATION:
                        InitBeginReplication();
                        break;
                    // A restart resets State and leaves the run paused.
                    case ArenaEventTypes.SYSTEM__RUN_END_RESTART:
                        Restart();
                        SetRunMode(RunMode.Paused);
                        break;
                    case ArenaEventTypes.SYSTEM__RUN_END_RESUME:
                        SetRunMode(RunMode.Running);
                        break;
                    case ArenaEventTypes.SYSTEM__RUN_END_PAUSE:
                    case ArenaEventTypes.SYSTEM__RUN_END_TERMINATE:
                        SetRunMode(RunMode.Paused);
                        break;
                    case ArenaEventTypes.SYSTEM__RUN_END_REPLICATION:
                        InitEndReplication();
                        break;
                    case ArenaEventTypes.SYSTEM__RUN_END_SIMULATION:
                        InitEndSimulation();
                        break;
                    case ArenaEventTypes.SYSTEM__RUN_END:
                        InitEnd();
                        break;
                    // Run errors stop directly here on the main thread instead of through the
                    // posted stop. The later posted stop then finds the engine unsubscribed and
                    // does nothing.
                    case ArenaEventTypes.SYSTEM__RUN_ERROR:
                        SetFailState();
                        ForceSimulationStop();
                        break;
                    case ArenaEventTypes.SYSTEM__STATISTIC_COLLECTION__CLEAR_STATISTICS_BEGIN:
                        break;
                    case ArenaEventTypes.SYSTEM__STATISTIC_COLLECTION__CLEAR_STATISTICS_END:
                        break;
                    case ArenaEventTypes.SYSTEM__STATISTIC_COLLECTION__UPDATE_INTERVAL_BEGIN:
                        break;
                    case ArenaEventTypes.SYSTEM__STATISTIC_COLLECTION__UPDATE_INTERVAL_END:
                        break;
                    case ArenaEventTypes.ENVIRONMENT__OPTIONS__RUN_SPEED_CHANGED:
                        ProcessRunSpeedChange();
                        break;
                }

                // The status is recorded even for codes not handled above, so ForceSimulationStop
                // knows how far the run got.
                OnStatusChanged((StatusType)nInfo);
            }
            catch (Exception ex)
            {
                SetFailState();
                CReports.ReportError("Simulation initialization failed and simulation will be stopped.", ex);
            }
        }

        /// <summary>
        /// Arena's status callback, which may arrive on any thread. Off the main thread, it is
        /// posted to ArenaStatusNotification. Begin, replication, restart and clear notifications
        /// are waited for with EndInvoke, so their state changes, such as table loading and
        /// clearing, finish before this callback returns. All other notifications return at once.
        /// Nothing is dispatched once the engine has failed.
        /// </summary>
        private void m_arena_StatusNotification(int nType, int nInfo, string sText)
        {
            if (!CheckFailState())
            {
                if (m_mainWin.InvokeRequired)
                {
                    IAsyncResult iar = m_mainWin.BeginInvoke(new Action<int, int, string>(ArenaStatusNotification), nType, nInfo, sText);

                    switch ((StatusType)nInfo)
                    {
                        case StatusType.RunBegin:
                        case StatusType.RunBeginSimulation:
                        case StatusType.RunBeginReplication:
                        case StatusType.RunEndReplication:
                        case StatusType.Restart:
                        case StatusType.ClearStats:
                        case StatusType.ClearSystem:
                            m_mainWin.EndInvoke(iar);
                            break;
                    }
                }
                else
                {
                    ArenaStatusNotification(nType, nInfo, sText);
                }
            }
            // Checked again after dispatch, so a failure raised by a handler that has already
            // completed is turned into a stop.
            if (CheckFailState())
            {
                CallForceSimulationStop();
            }
        }

        protected void DisableSimulation()
        {
            m_simulating = false;
        }

        /// <summary>
        /// Enabling simulation replays the history queued so far right away.
        /// </summary>
        protected void EnableSimulation()
        {
            m_simulating = true;
            Simulate();
        }

        /// <summary>
        /// Replays all pending events against State. A false result or an exception fails the run
        /// and shows a message.
        /// </summary>
        protected void Simulate()
        {
            if (m_simulating)
            {
                bool success = true;

                try
                {
                    success = State.History.DoAll(this);
                }
                catch (Exception ex)
                {
                    Trace.WriteLine(ex);
                    success = false;
                }
                
                if (!success)
                {
                    SetFailState();
                    CReports.ReportInfo("Simulation runtime failed, the simulation was stopped.", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                }
            }
        }

        #endregion

        #region Event Posting

        protected void ProcessEvent()
        {
            Simulate();
        }

        /// <summary>
        /// Null events are ignored. The lock matches SetFailState, so an event is added either
        /// before the history is cleared or after it, never during.
        /// </summary>
        private void AddEvent(SmEvent evt)
        {
            lock (this)
            {
                if (null != evt)
                {
                    // Events that arrive outside a replication are initialization events.
                    evt.InitEvent = !m_replicationRun;
                    State.History.Add(evt);
                }
            }
        }

        /// <summary>
        /// Proxy callback path. It queues the event and replays on the main thread with Invoke,
        /// which waits, so the callback does not return until State has caught up.
        /// </summary>
        private void ProxyProcessEvent(SmEvent evt)
        {
            if (!CheckFailState())
            {
                AddEvent(evt);

                if (m_mainWin.InvokeRequired)
                {
                    m_mainWin.Invoke(new Action(ProcessEvent));
                }
                else
                {
                    ProcessEvent();
                }
            }
            if (CheckFailState())
            {
                CallForceSimulationStop();
            }
        }

        /// <summary>
        /// Listener thread path. It queues the event and posts an asynchronous replay. For time
        /// advances it then blocks until the replay has drained the history. Outside real-time
        /// mode, it also waits until wall-clock time reaches the sync times, which throttles how
        /// fast simulation time advances.
        /// </summary>
        private void ArenaEventListenerProcessEvent(SmEvent evt)
        {
            if (!CheckFailState())
            {
                try
                {
                    AddEvent(evt);
                    m_mainWin.BeginInvoke(new Action(ProcessEvent));

                    if (evt is TimeAdvanceEvent)
                    {
                        // Polls in 1 ms steps until the main thread has replayed everything. It
                        // stops early if simulation is disabled, for example by a failure.
                        while (m_simulating && !State.History.AllDone)
                        {
                            Thread.Sleep(1);
                        }

                        if (!m_properties.RealTimeMode)
                        {
                            double tnow = State.TNOW;
                            var syncTimes = State.SyncTimes;
                            // If the current simulation time has a sync entry, the thread waits
                            // until that entry's end time passes or the entry is removed
                            // elsewhere, then drops it.
                            if (syncTimes.ContainsKey(tnow))
                            {
                                var tmpSyncTime = syncTimes[tnow];
                                while (syncTimes.ContainsKey(tnow) && (tmpSyncTime.EndTime > DateTime.Now))
                                {
                                    Thread.Sleep(1);
                                }
                                syncTimes.Remove(tnow);
                            }

                            // For the remaining entries, each one's current sync time is taken,
                            // the first entry per distinct time is kept, and the thread waits for
                            // the latest. For example, entries giving now+1 s and now+3 s make it
                            // wait until now+3 s, or until that entry leaves the collection.
                            if (syncTimes.Count > 0)
                            {
                                Dictionary<DateTime, SyncTime> dict = new Dictionary<DateTime, SyncTime>();
                                foreach (KeyValuePair<double, SyncTime> kvp in syncTimes)
                                {
                                    var cst = kvp.Value.GetCurrentSyncTime();
                                    if (!dict.ContainsKey(cst))
                                    {
                                        dict.Add(cst, kvp.Value);
                                    }
                                }

                                var dictMax = dict.Keys.Max();
                                var tst = dict[dictMax];
                                while (syncTimes.Values.Contains(tst) && (tst.GetCurrentSyncTime() > DateTime.Now))
                                {
                                    Thread.Sleep(1);
                                }
                            }

                        }
                    }
                }
                catch (ThreadAbortException)
                {
                    // Aborts pass through, so stopping the listener is not reported as a failure.
                    throw;
                }
                catch (Exception ex)
                {
                    // Any other error fails the run and shows a message; the check below then
                    // posts the stop.
                    Trace.WriteLine(ex);
                    SetFailState();
                    CReports.ReportInfo("Simulation runtime failed, the simulation will be stopped.\r\nArena event listener failed.", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                }
            }
            if (CheckFailState())
            {
                CallForceSimulationStop();
            }
        }

        /// <summary>
        /// Each proxy callback wraps its arguments in the matching event type and feeds
        /// ProxyProcessEvent.
        /// </summary>
        private void Proxy_TimeAdvance(double tnow, double dtime)
        {
            ProxyProcessEvent(new TimeAdvanceEvent(tnow, dtime));
        }

        private void Proxy_SetAttribute(int entity, int attribute, int value, int entityType)
        {
            ProxyProcessEvent(new SetAttributeEvent(entity, value, entityType));
        }

        private void Proxy_Status(int objId, object value, int index, double tnow)
        {
            ProxyProcessEvent(new StatusEvent(objId, value, index, tnow));
        }

        private void Proxy_InsertInQueue(int entity, int queue, int rank)
        {
            ProxyProcessEvent(new InsertInQueueEvent(entity, queue, rank));
        }

        private void Proxy_RemoveFromQueue(int entity, int queue)
        {
            ProxyProcessEvent(new RemoveFromQueueEvent(entity, queue));
        }

        private void Proxy_InsertInStorage(int entity, int storage)
        {
            ProxyProcessEvent(new InsertInStorageEvent(entity, storage));
        }

        private void Proxy_RemoveFromStorage(int entity, int storage)
        {
            ProxyProcessEvent(new RemoveFromStorageEvent(entity, storage));
        }

        private void Proxy_ChangeResourceState(int resource, int State)
        {
            ProxyProcessEvent(new ChgResourceStateEvent(resource, State));
        }

        private void Proxy_ChangeResourceEntity(int resource, int entity, int units)
        {
            ProxyProcessEvent(new ChgResourceEntityEvent(resource, entity, units));
        }

        private void Proxy_Station(int entity, int station, int transporter, int unit)
        {
            ProxyProcessEvent(new StationEvent(entity, station, transporter, unit));
        }

        private void Proxy_Transfer(int entity, int beginStation, int endStation, double duration, int Path, int transporter, int unit, int block, int Direction, double velocity)
        {
            ProxyProcessEvent(new TransferEvent(entity, beginStation, endStation, duration,
                Path, transporter, unit, block, Direction, velocity));
        }

        private void Proxy_ChangeTransporterState(int transporter, int unit, int State)
        {
            ProxyProcessEvent(new ChgTrnStateEvent(transporter, unit, State));
        }

        private void Proxy_AccessConveyor(int entity, int link, int conveyor, int moving)
        {
            ProxyProcessEvent(new AccessCnvEvent(entity, link, conveyor, moving));
        }

        private void Proxy_Convey(int entity, int beginStation, int endStation, int conveyor, double velocity, int accum, int Distance, int link, int moving)
        {
            ProxyProcessEvent(new ConveyEvent(entity, beginStation, endStation, conveyor, velocity, accum, Distance, link, moving));
        }

        private void Proxy_Exit(int entity, int conveyor, int moving)
        {
            ProxyProcessEvent(new ExitEvent(entity, conveyor, moving));
        }

        private void Proxy_Accumulate(int entity, int Go, int Distance)
        {
            ProxyProcessEvent(new AccumulateEvent(entity, Go, Distance));
        }

        private void Proxy_SetVelocity(int conveyor, double velocity)
        {
            ProxyProcessEvent(new SetVelocityEvent(conveyor, velocity));
        }

        private void Proxy_AddGuided(int entity, int transporter, int unit, int display)
        {
            ProxyProcessEvent(new AddGuidedEvent(entity, transporter, unit, display));
        }

        private void Proxy_UpdateGuided(int entity, int transporter, int unit, int linkInx, int linkPos, int linkDir, int linkLen, int action, double velocity)
        {
            ProxyProcessEvent(new UpdateGuidedEvent(entity, transporter, unit, linkInx, linkPos, linkDir, linkLen, action, velocity));
        }

        private void Proxy_Dispose(int entity)
        {
            ProxyProcessEvent(new DisposeEvent(entity));
        }

        private void Proxy_ChangeConveyorOwner(int conveyor, int oldEntity, int newEntity)
        {
            ProxyProcessEvent(new ChgCnvOwnerEvent(conveyor, oldEntity, newEntity));
        }

        private void Proxy_InitResource(int resource, int State)
        {
            ProxyProcessEvent(new InitResourceEvent(resource, State));
        }

        private void Proxy_InitTransporter(int transporter, int unit, int station, int State)
        {
            ProxyProcessEvent(new InitTrnEvent(transporter, unit, station, State));
        }

        private void Proxy_InitGuided(int entity, int transporter, int unit, int linkInx, int linkPos, int linkDir, int linkLen, int State)
        {
            ProxyProcessEvent(new InitGuidedEvent(entity, transporter, unit, linkInx, linkPos, linkDir, linkLen, State));
        }

        private void Proxy_SetTranporterVelocity(int transporter, int unit, double velocity)
        {
            ProxyProcessEvent(new SetTrnVelocityEvent(transporter, unit, velocity));
        }

        private void Proxy_CopyPicture(int oldEntity, int newEntity)
        {
            ProxyProcessEvent(new CopyPictEvent(oldEntity, newEntity));
        }

        private void Proxy_MoveResource(int resource, int entity, int oldPosition, int newPosition)
        {
            ProxyProcessEvent(new MoveResEvent(resource, entity, oldPosition, newPosition));
        }

        private void Proxy_StatusError(int objId)
        {
            ProxyProcessEvent(new StatusErrorEvent(objId));
        }

        #endregion

        #region Control interface

        /// <summary>
        /// Order matters here. The fail flag is cleared before subscribing, because notifications
        /// arriving while it is still set would be dropped. The last status starts as RunEnd, so an
        /// early forced stop runs no end steps.
        /// </summary>
        protected void BeforeEngineStart()
        {
            m_failState = false;
            m_lastArenaStatus = StatusType.RunEnd;
            m_properties.Refresh();
            SubscribeAnimation();
        }

        /// <summary>
        /// Activates the model and attaches the listeners, then runs with animation (Go) or without
        /// it (FastForward).
        /// </summary>
        public override void Start()
        {
            m_model.Activate();
            BeforeEngineStart();
            if (Properties.EnableAnimation)
            {
                m_model.Go(smGoType.smGoReturn);
            }
            else
            {
                m_model.FastForward(smGoType.smGoReturn);
            }
        }

        /// <summary>
        /// Ends the model through the visualization. The engine's own teardown follows from Arena's
        /// end notifications or from ForceSimulationStop.
        /// </summary>
        public override void Stop()
        {
            m_visualization.EndModel();
        }

        public override void Pause()
        {
            m_model.Pause();
        }

        /// <summary>
        /// Forced stop; does nothing unless a run is subscribed.
        /// </summary>
        public override void Close()
        {
            ForceSimulationStop();
        }

        /// <summary>
        /// Records the status before raising StatusChanged, so handlers and ForceSimulationStop see
        /// the same value.
        /// </summary>
        protected virtual void OnStatusChanged(StatusType status)
        {
            m_lastArenaStatus = status;
            if (null != StatusChanged)
            {
                StatusChanged(this, new ArenaStatusEventArgs(status));
            }
        }

        #endregion
    }
}
