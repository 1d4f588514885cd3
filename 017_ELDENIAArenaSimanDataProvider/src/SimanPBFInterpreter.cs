/*
 * Plays back a recorded simulation file as a simulation engine. The constructor loads the file,
 * and a time engine then drives playback through time and run-state events. On each time event,
 * the recorded events between the previous and the new time are added to the runtime history and
 * executed. The engine is told to stop when execution reports false. The first switch to Running
 * after a stop clears the runtime state, rebuilds the lookup tables from the file's initial data
 * and counts one more replication. Start, Pause and Stop are ignored while no file is loaded.
 */
using System;
using System.Collections.Generic;

namespace ELDENIA.Arena.SimanDataProvider
{
    public class SimanPBFInterpreter : SimulationEngine
    {
        protected TimeEngine m_timeEngine;
        protected PBFReader m_reader;
        protected InterpreterProperties m_properties;
        /// <summary>
        /// Starts true so the first Running transition initializes the runtime, and is set again on
        /// Stopped. Resuming from Paused therefore keeps the current state.
        /// </summary>
        private bool m_stopped = true;

        public SimanPBFInterpreter(string pbfFile)
        {
            Load(pbfFile);
        }

        public bool IsLoaded
        {
            get
            {
                // Close sets the reader to null, so IsLoaded turns false after Close.
                return (m_reader != null);
            }
        }

        protected void Load(string pbfFile)
        {
            if (IsLoaded)
            {
                throw new Exception("Data already loaded.");
            }
            m_reader = new PBFReader();
            m_reader.Load(pbfFile);

            m_timeEngine = new TimeEngine();
            m_properties = new InterpreterProperties(m_timeEngine, m_reader);
            // Handlers are attached only after the reader exists, because TimeEngine_TimeEvent
            // reads m_reader.
            m_timeEngine.TimeEvent += new TimeEventHandler(TimeEngine_TimeEvent);
            m_timeEngine.StateChangeEvent += new RunEventHandler(TimeEngine_StateChangeEvent);
        }

        public override void Close()
        {
            m_properties = null;
            m_reader = null;
            if (m_timeEngine != null)
            {
                // A new delegate for the same method on the same instance compares equal, so this
                // removes the handler added in Load.
                m_timeEngine.TimeEvent -= new TimeEventHandler(TimeEngine_TimeEvent);
                m_timeEngine.StateChangeEvent -= new RunEventHandler(TimeEngine_StateChangeEvent);
                m_timeEngine = null;
            }
        }

        public override void Start()
        {
            if (IsLoaded)
            {
                m_timeEngine.Start();
            }
        }

        public override void Pause()
        {
            if (IsLoaded)
            {
                m_timeEngine.Pause();
            }
        }

        public override void Stop()
        {
            if (IsLoaded)
            {                             
                m_timeEngine.Stop();
            }
        }

        public override SimulationProperties Properties
        {
            get { return m_properties; }
        }

        private void TimeEngine_TimeEvent(object sender, TimeEventArgs args)
        {
            try
            {
                // An OldTime of -1 marks the first tick; the file's initial batch is replayed
                // instead of a time slice.
                if (args.OldTime == -1)
                {
                    State.History.AddRange(m_reader.Initials.Batch);
                }
                else
                {
                    State.History.AddRange(GetTimeAdvanceBatch(args.OldTime, args.Time));
                }
                // Sets Stop when DoAll reports false, ending the run.
                args.Stop = !State.History.DoAll(this);
            }
            catch (Exception)
            {
            }

        }



        private void TimeEngine_StateChangeEvent(object sender, RunEventArgs args)
        {
            switch (args.State)
            {
                case TimeEngineState.PreRun:
                    SetRunMode(RunMode.PreRun);
                    break;
                case TimeEngineState.Running:
                    SetRunMode(RunMode.Running);
                    if (m_stopped)
                    {
                        m_stopped = false;
                        InitializeRuntime();
                    }
                    break;
                case TimeEngineState.Paused:
                    SetRunMode(RunMode.Paused);
                    break;
                case TimeEngineState.Stopped:
                    m_stopped = true;
                    SetRunMode(RunMode.Stopped);
                    break;
            }
        }

        private void InitializeRuntime()
        {
            State.Clear();
            LoadTables();

            // Incremented on each reinitialization, so every run started from a stopped state
            // counts as a new replication.
            State.Replication += 1;
        }

        private void LoadTables()
        {
            // Each table gets ids from 1 in file order. The order of tables matters: net links
            // look up intersections, segment sets and distance sets look up stations, networks
            // look up net links, conveyors look up segment sets, and transporters look up distance
            // sets and networks. Each table must be filled before the ones that use it.
            int id = 1;
            foreach (PictureTableItem item in m_reader.Initials.Tables.PictureTable)
            {
                State.Pictures.Add(id++, item.Name);
            }
            id = 1;
            foreach (string item in m_reader.Initials.Tables.QueueTable)
            {
                State.Queues.Add(id++, new Queue(item));
            }
            id = 1;
            foreach (string item in m_reader.Initials.Tables.StorageTable)
            {
                State.Storages.Add(id++, new Storage(item));
            }
            id = 1;
            foreach (ResourceTableItem item in m_reader.Initials.Tables.ResourceTable)
            {
                State.Resources.Add(id++, new Resource(item));
            }
            id = 1;
            foreach (StationTableItem item in m_reader.Initials.Tables.StationTable)
            {
                State.Stations.Add(id++, new Station(item.Name));
            }
            id = 1;
            foreach (string item in m_reader.Initials.Tables.IntersectionTable)
            {
                State.Intersections.Add(id++, new Intersection(item));
            }
            id = 1;
            foreach (NetworkLinkTableItem item in m_reader.Initials.Tables.NetworkLinkTable)
            {
                State.NetLinks.Add(id++, new NetLink(item, State.Intersections));
            }
            id = 1;
            foreach (SegmentSetTableItem item in m_reader.Initials.Tables.SegmentSetTable)
            {
                State.Segments.Add(id++, new SegmentSet(item, State.Stations));
            }
            id = 1;
            foreach (NetworkTableItem item in m_reader.Initials.Tables.NetworkTable)
            {
                State.Networks.Add(id++, new Network(item, State.NetLinks));
            }
            id = 1;
            foreach (ConveyorTableItem item in m_reader.Initials.Tables.ConveyorTable)
            {
                State.Conveyors.Add(id++, new Conveyor(item, State.Segments));
            }
            id = 1;
            foreach (DistanceSetTableItem item in m_reader.Initials.Tables.DistanceSetTable)
            {
                State.DistanceSets.Add(id++, new DistanceSet(item, State.Stations));
            }
            id = 1;
            foreach (TransporterTableItem item in m_reader.Initials.Tables.TransporterTable)
            {
                State.Transporters.Add(id++, new Transporter(item, State.DistanceSets, State.Networks));
            }
            id = 1;
            foreach (EntityTypeTableItem item in m_reader.Initials.Tables.EntityTypeTable)
            {
                State.EntityTypes.Add(id++, item.Name);
            }
            // Status expressions keep the keys from the file instead of sequential ids.
            foreach (var item in m_reader.Initials.Tables.StatusExprTable)
            {
                State.StatusExpressions.Add(item.Key, new StatusExpression(item.Value.Name, item.Value.Expression));
            }
        }

        /// <summary>
        /// Walks the body events in file order, tracking the TNow of the latest time-advance event;
        /// events before the first one count as time 0. It keeps events whose time lies in
        /// [fromTime, toTime) and stops at the first event whose time exceeds toTime. Example for 5
        /// to 10: an event after a TNow 7.5 advance is kept. One after a TNow 10 advance is
        /// skipped, but the walk goes on. One after TNow 12 ends the walk.
        /// </summary>
        private List<SmEvent> GetTimeAdvanceBatch(double fromTime, double toTime)
        {
            List<SmEvent> batch = new List<SmEvent>();
            double time = 0.0;
            foreach (SmEvent item in m_reader.BodyEvents)
            {
                if (item is TimeAdvanceEvent)
                {
                    time = ((TimeAdvanceEvent)item).TNow;
                }
                if (time >= fromTime && time < toTime)
                {
                    batch.Add(item);
                }
                if (time > toTime)
                {
                    break;
                }
            }
            return batch;
        }
    }
}
