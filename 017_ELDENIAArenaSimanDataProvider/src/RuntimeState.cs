using System;
using System.Collections.Generic;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// The state of a run as the animation sees it: the model's tables (keyed by their 1-based
    /// numbers), the entities, the event history, the clock and the replication. Parent is the
    /// engine that owns it.
    /// </summary>
    public class RuntimeState
    {
        /// <summary>
        /// Number of done events kept for undo.
        /// </summary>
        public const int HistoryDepth = 1000;

        private SimulationEngine m_parent;
        private StateDictionary<Entity> m_entities = new StateDictionary<Entity>();
        private StateDictionary<Resource> m_resources = new StateDictionary<Resource>();
        private Dictionary<int, Station> m_stations = new Dictionary<int, Station>();
        private Dictionary<int, Queue> m_queues = new Dictionary<int, Queue>();
        private Dictionary<int, Storage> m_storages = new Dictionary<int, Storage>();
        private Dictionary<int, Intersection> m_intersections = new Dictionary<int, Intersection>();
        private Dictionary<int, NetLink> m_netLinks = new Dictionary<int, NetLink>();
        private Dictionary<int, SegmentSet> m_segments = new Dictionary<int, SegmentSet>();
        private Dictionary<int, Network> m_networks = new Dictionary<int, Network>();
        private Dictionary<int, Conveyor> m_conveyors = new Dictionary<int, Conveyor>();
        private Dictionary<int, DistanceSet> m_distanceSets = new Dictionary<int, DistanceSet>();
        private Dictionary<int, Transporter> m_transporters = new Dictionary<int, Transporter>();
        private Dictionary<StatusExprTableKey, StatusExpression> m_statusExpressions = new Dictionary<StatusExprTableKey, StatusExpression>();
        private Dictionary<int, string> m_pictures = new Dictionary<int, string>();
        private Dictionary<int, string> m_entityTypes = new Dictionary<int, string>();
        private Paths m_paths = new Paths();
        private SmEventHistory m_history = new SmEventHistory(HistoryDepth);
        private SyncTimes m_syncTimes;
        private double m_tnow;
        private int m_replication;

        public event TimeEventHandler TimeEvent;
        public event EventHandler ReplicationChanged;
        public event EventHandler SystemCleared;
        public event EventHandler SystemRestarted;

        public RuntimeState(SimulationEngine parent)
        {
            m_parent = parent;
            m_syncTimes = new SyncTimes(this);
        }

        #region Properties

        public SimulationEngine Parent { get { return m_parent; } }
        public StateDictionary<Entity> Entities { get { return m_entities; } }
        public StateDictionary<Resource> Resources { get { return m_resources; } }
        public Dictionary<int, Station> Stations { get { return m_stations; } }
        public Dictionary<int, Queue> Queues { get { return m_queues; } }
        public Dictionary<int, Storage> Storages { get { return m_storages; } }
        public Dictionary<int, Intersection> Intersections { get { return m_intersections; } }
        public Dictionary<int, NetLink> NetLinks { get { return m_netLinks; } }
        public Dictionary<int, SegmentSet> Segments { get { return m_segments; } }
        public Dictionary<int, Network> Networks { get { return m_networks; } }
        public Dictionary<int, Conveyor> Conveyors { get { return m_conveyors; } }
        public Dictionary<int, DistanceSet> DistanceSets { get { return m_distanceSets; } }
        public Dictionary<int, Transporter> Transporters { get { return m_transporters; } }
        public Dictionary<StatusExprTableKey, StatusExpression> StatusExpressions { get { return m_statusExpressions; } }
        public Dictionary<int, string> Pictures { get { return m_pictures; } }
        public Dictionary<int, string> EntityTypes { get { return m_entityTypes; } }
        public Paths Paths { get { return m_paths; } }
        public SmEventHistory History { get { return m_history; } }
        public SyncTimes SyncTimes { get { return m_syncTimes; } }

        /// <summary>
        /// Date and time of simulated time 0.
        /// </summary>
        public DateTime DateTimeOffset { get; set; }

        /// <summary>
        /// Current simulated time; setting it raises TimeEvent with the previous and the new time.
        /// </summary>
        public double TNOW
        {
            get { return m_tnow; }
            set
            {
                double oldTime = m_tnow;
                m_tnow = value;
                if (TimeEvent != null)
                    TimeEvent(this, new TimeEventArgs(oldTime, value));
            }
        }

        /// <summary>
        /// Number of the current replication, 0 before the first; setting it raises
        /// ReplicationChanged.
        /// </summary>
        public int Replication
        {
            get { return m_replication; }
            set
            {
                m_replication = value;
                if (ReplicationChanged != null)
                    ReplicationChanged(this, EventArgs.Empty);
            }
        }

        #endregion Properties

        #region Methods

        /// <summary>
        /// Empties everything, the model's tables included, before the tables of a new run are
        /// loaded; the clock and the replication count go back to 0.
        /// </summary>
        public void Clear()
        {
            m_entities.Clear();
            m_resources.Clear();
            m_stations.Clear();
            m_queues.Clear();
            m_storages.Clear();
            m_intersections.Clear();
            m_netLinks.Clear();
            m_segments.Clear();
            m_networks.Clear();
            m_conveyors.Clear();
            m_distanceSets.Clear();
            m_transporters.Clear();
            m_statusExpressions.Clear();
            m_pictures.Clear();
            m_entityTypes.Clear();
            m_paths.Clear();
            m_history.Clear();
            m_syncTimes.Clear();
            m_tnow = 0;
            m_replication = 0;
        }

        /// <summary>
        /// Empties the system for a new replication: the entities leave their containers and the table (each
        /// reported as removed), the paths empty, the resources go back to their undefined state, and
        /// the history, the sync times and the clock start again. Raises SystemCleared.
        /// </summary>
        public void ClearSystem()
        {
            ResetSystem();
            if (SystemCleared != null)
                SystemCleared(this, EventArgs.Empty);
        }

        /// <summary>
        /// The same emptying as ClearSystem when the run starts over; raises SystemRestarted.
        /// </summary>
        public void Restart()
        {
            ResetSystem();
            if (SystemRestarted != null)
                SystemRestarted(this, EventArgs.Empty);
        }

        private void ResetSystem()
        {
            foreach (int key in new List<int>(m_entities.Keys))
            {
                Entity entity = m_entities[key];
                while (entity.LastContainer != null)
                    entity.RemoveContainer(entity.LastContainer);
                m_entities.Remove(key);
            }
            foreach (Resource resource in m_resources.Values)
                resource.State = ResourceState.Undefined;
            foreach (Path path in m_paths)
                path.Animations.Clear();
            m_history.Clear();
            m_syncTimes.Clear();
            m_tnow = 0;
        }

        #endregion Methods
    }
}
