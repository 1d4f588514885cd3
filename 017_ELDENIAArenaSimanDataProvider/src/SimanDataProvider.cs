/*
 * Holds the simulation's lookup tables, a named station with two holding areas, and an undo/redo
 * history of simulation events. Tables creates one empty collection for each kind of item and
 * returns those same collections through its getters, so callers fill and read them directly.
 * Station owns two holding areas: one is its parking area and what the holding-area interface
 * returns; the other collects animations added through the container interface. SmEventHistory
 * wraps each added event in a HistoryItem, which records whether its event is done. It moves a
 * cursor forward on Do and back on Undo, drops the oldest done items once the depth limit is
 * reached, and raises an event after each step.
 */
namespace ELDENIA.Arena.SimanDataProvider
{
    using System;
    using System.Collections.Generic;
    using System.Collections;

    #region Tables
    /// <summary>
    /// The constructor creates each collection empty, and the getters return the fields as they
    /// are, so callers add to and read the shared instance rather than a copy.
    /// </summary>
    public class Tables
    {
        protected List<PictureTableItem> m_PictureTable;
        protected List<EntityTypeTableItem> m_EntityTypeTable;
        protected List<string> m_QueueTable;
        protected List<string> m_StorageTable;
        protected List<StationTableItem> m_StationTable;
        protected List<string> m_IntersectionTable;
        protected List<NetworkLinkTableItem> m_NetworkLinkTable;
        protected List<SegmentSetTableItem> m_SegmentSetTable;
        protected List<NetworkTableItem> m_NetworkTable;
        protected List<ConveyorTableItem> m_ConveyorTable;
        protected List<DistanceSetTableItem> m_DistanceSetTable;
        protected List<TransporterTableItem> m_TransporterTable;
        /// <summary>
        /// This is the only keyed table, with items looked up by StatusExprTableKey; adding a
        /// second item with an equal key through Dictionary.Add throws ArgumentException.
        /// </summary>
        protected Dictionary<StatusExprTableKey, StatusExprTableItem> m_StatusExprTable;
        protected List<ResourceTableItem> m_ResourceTable;

        public Tables()
        {
            m_PictureTable = new List<PictureTableItem>();
            m_EntityTypeTable = new List<EntityTypeTableItem>();
            m_QueueTable = new List<string>();
            m_StorageTable = new List<string>();
            m_StationTable = new List<StationTableItem>();
            m_IntersectionTable = new List<string>();
            m_NetworkLinkTable = new List<NetworkLinkTableItem>();
            m_SegmentSetTable = new List<SegmentSetTableItem>();
            m_NetworkTable = new List<NetworkTableItem>();
            m_ConveyorTable = new List<ConveyorTableItem>();
            m_DistanceSetTable = new List<DistanceSetTableItem>();
            m_TransporterTable = new List<TransporterTableItem>();
            m_StatusExprTable = new Dictionary<StatusExprTableKey, StatusExprTableItem>();
            m_ResourceTable = new List<ResourceTableItem>();
        }

        public List<PictureTableItem> PictureTable { get { return m_PictureTable; } }
        public List<EntityTypeTableItem> EntityTypeTable { get { return m_EntityTypeTable; } }
        public List<string> QueueTable { get { return m_QueueTable; } }
        public List<string> StorageTable { get { return m_StorageTable; } }
        public List<StationTableItem> StationTable { get { return m_StationTable; } }
        public List<string> IntersectionTable { get { return m_IntersectionTable; } }
        public List<NetworkLinkTableItem> NetworkLinkTable { get { return m_NetworkLinkTable; } }
        public List<SegmentSetTableItem> SegmentSetTable { get { return m_SegmentSetTable; } }
        public List<NetworkTableItem> NetworkTable { get { return m_NetworkTable; } }
        public List<ConveyorTableItem> ConveyorTable { get { return m_ConveyorTable; } }
        public List<DistanceSetTableItem> DistanceSetTable { get { return m_DistanceSetTable; } }
        public List<TransporterTableItem> TransporterTable { get { return m_TransporterTable; } }
        public Dictionary<StatusExprTableKey, StatusExprTableItem> StatusExprTable { get { return m_StatusExprTable; } }
        public List<ResourceTableItem> ResourceTable { get { return m_ResourceTable; } }
    }
    #endregion	// Tables

    #region #Station
    public class Station : SmObject, IHoldingAreaProvider, IAnimationContainer
    {
        string _name;
        HoldingArea _parking;
        /// <summary>
        /// Receives the animations added and removed through IAnimationContainer, kept apart from
        /// the parking area that the holding-area interface returns.
        /// </summary>
        HoldingArea _holdEntities;

        #region Constructor
        public Station(string name)
        {
            // Both areas are constructed with this station, before the name is set.
            _parking = new HoldingArea(this);
            _holdEntities = new HoldingArea(this);
            _name = name;
        }
        #endregion	//  Constructor

        #region Properties
        public string Name { get { return _name; } }
        public HoldingArea Parking { get { return _parking; } }
        /// <summary>
        /// Code that sees the station only as an IHoldingAreaProvider gets the parking area, not
        /// the area holding animations.
        /// </summary>
        HoldingArea IHoldingAreaProvider.HoldingArea { get { return _parking; } }
        #endregion	//  Properties

        #region Collection of things in station
        void IAnimationContainer.Add(Animation item)
        {
            _holdEntities.Add(item);
        }

        bool IAnimationContainer.Remove(Animation item)
        {
            return _holdEntities.Remove(item);
        }
        #endregion	//  Collection of things in station
    }
    #endregion	//  Station

    #region SmEventHistory
    /// <summary>
    /// An ordered collection of events.  The next event not yet done can be done,
    /// and the most recently done event can be undone.  For example if events 0 to 9 are done,
    /// only 9 can be undone; after that, 8 can be undone.
    /// </summary>
    public class SmEventHistory : IEnumerable<HistoryItem>
    {
        /// <summary>
        /// Guards the list and the cursor in Add, CanDo, Do and CanUndo; because Do raises
        /// SmEventDone inside the lock, handlers run while it is held.
        /// </summary>
        private object m_SynchronizeLock;
        /// <summary>
        /// -1 is the initial state.  0 to n are those items done.
        /// Once an Undo happens, this index is decremented as far as the first item
        /// and an Item may be done if CanDo.  Once a Do happens, this index is incremented to allow
        /// more items to be undone if CanUndo.
        /// </summary>
        private int m_LastDoneIndex;
        /// <summary>
        /// Maximum count of done items kept; once the cursor reaches depth - 1, each further Do
        /// drops the oldest item instead of advancing the cursor.
        /// </summary>
        private int m_historyDepth;
        /// <summary>
        /// Items in order: those at 0 to m_LastDoneIndex are done, and the rest wait to be done.
        /// </summary>
        List<HistoryItem> m_list;

        public event SmEventHandler SmEventDone;
        public event SmEventHandler SmEventUndone;

        public SmEventHistory(int depth)
        {
            m_historyDepth = depth;
            m_LastDoneIndex = -1;
            m_processingSmEvents = false;
            m_SynchronizeLock = new object();
            this.m_list = new List<HistoryItem>();
        }
        /// <summary>
        /// Drops every item and puts the cursor back to -1 without raising SmEventUndone for the
        /// items that were done.
        /// </summary>
        public void Clear()
        {
            m_list.Clear();
            m_LastDoneIndex = -1;
            m_processingSmEvents = false;
        }
        public int Count { get { return m_list.Count; } }

        #region Add
        public void Add(SmEvent item)
        {
            lock (m_SynchronizeLock)
            {
                // New items go after any waiting ones, so they are done only after everything
                // before them.
                m_list.Add(new HistoryItem(item));
            }
        }
    	/// <summary>
    	/// Adds each event in enumeration order, taking the lock once per item.
    	/// </summary>
    	public void AddRange(IEnumerable<SmEvent> items)
    	{
    		foreach(SmEvent item in items)
    		{
    			Add(item);
    		}
    	}
        #endregion	//  Add

        #region Do
        public bool CanDo
        {
            get
            {
                lock (m_SynchronizeLock)
                {
                    int lastIndex = m_LastDoneIndex;
                    // Example: with 5 items and the cursor at 2, item 3 is next and its own CanDo
                    // decides; with the cursor at 4 nothing is left, so the result is false.
                    return (lastIndex < (m_list.Count - 1)) ? (m_list[lastIndex + 1].CanDo) : false;
                }
            }
        }
        public bool Do(IRuntime rt)
        {
            lock (m_SynchronizeLock)
            {
                int lastIndex = m_LastDoneIndex;
                if (lastIndex < (m_list.Count - 1))
                {
                    HistoryItem item = m_list[lastIndex + 1];
                    // HistoryItem.Do gives true here only when the event reports success, so a
                    // failed event leaves the cursor where it was, and the item can be tried
                    // again.
                    if (item.CanDo && item.Do(rt))
                    {
                        // Example with depth 3: after items 0 to 2 are done the cursor is 2; doing
                        // item 3 removes item 0, item 3 shifts to index 2, and the cursor stays at
                        // 2, still on the last done item.
                        if (m_LastDoneIndex < m_historyDepth - 1)
                            m_LastDoneIndex++;
                        else
                            m_list.RemoveAt(0);

                        // Raised after the cursor has moved, so handlers see the updated state;
                        // the cast holds because Add only wraps SmEvent instances.
                        OnSmEventDone(new SmEventArgs(rt, (SmEvent)item.Event));
                        return true;
                    }
                }
            }
            return false;
        }
        #endregion	//  Do

        /// <summary>
        /// Set while DoAll runs, so a nested DoAll, for instance from an SmEventDone handler,
        /// returns true at once instead of starting a second loop.
        /// </summary>
        bool m_processingSmEvents;
        public bool AllDone
        {
            get 
            {
                // True when nothing is waiting to be done, including an empty history, where the
                // cursor is -1 and Count is 0.
                return m_LastDoneIndex == m_list.Count - 1;
            }
        }
        public bool DoAll(IRuntime rt)
        {
            // Starts true, so a history with nothing to do, or a nested call, reports success.
            bool r = true;
            if (!m_processingSmEvents)
            {
                try
                {
                    m_processingSmEvents = true;

                    #region Do Until Can't
                    while (!AllDone)
                    {
                        bool done = Do(rt);
                        r = done;       // always set to the result of the last Do.

                        // If Do failed, and there is still items to do,
                        // then don't bother trying to do the rest.
                        if (!done)
                            break;
                    }
                    #endregion	// Do Until Can't
                }
                finally
                {
                    // Reset in finally so that an exception from an event or handler does not stop
                    // later DoAll calls from doing anything.
                    m_processingSmEvents = false;
                }
            }
            return r;
        }

        #region Undo
        public bool CanUndo
        {
            get
            {
                lock (m_SynchronizeLock)
                {
                    int lastDone = m_LastDoneIndex;
                    // Only the item at the cursor can be undone; a cursor of -1 means nothing is
                    // done.
                    return (lastDone >= 0) ? (m_list[lastDone].CanUndo) : false;
                }
            }
        }

        /// <summary>
        /// Undoes the most recently done item.
        /// </summary>
        public bool Undo(IRuntime rt)
        {
            int lastDone = m_LastDoneIndex;
            if (lastDone >= 0)
            {
                HistoryItem item = m_list[lastDone];
                // On success the cursor moves back one, so the undone item becomes the next one Do
                // will redo; items after it stay in the list.
                if (item.CanUndo && item.Undo(rt))
                {
                    m_LastDoneIndex--;
                    OnSmEventUndone(new SmEventArgs(rt, (SmEvent)item.Event));
                    return true;
                }
            }
            return false;
        }
        #endregion	//  Undo

        #region Overidable Event raising
        /// <summary>
        /// Subclasses can override these to act before, or instead of, raising the event; handlers
        /// receive the runtime and the event.
        /// </summary>
        protected virtual void OnSmEventDone(SmEventArgs args)
        {
            if (SmEventDone != null)
                SmEventDone(this, args);
        }

        protected virtual void OnSmEventUndone(SmEventArgs args)
        {
            if (SmEventUndone != null)
                SmEventUndone(this, args);
        }
        #endregion	//  Overidable Event raising

        /// <summary>
        /// Describes the next item to do and the item that would be undone, either of which may be
        /// absent; any exception while building the text is added to it rather than thrown.
        /// </summary>
        public override string ToString()
        {
            string str = "SmEventHistory:";
            try
            {
                int lastIndex = m_LastDoneIndex;
                if (lastIndex < (m_list.Count - 1))
                {
                    HistoryItem item = m_list[lastIndex + 1];
                    str += Environment.NewLine;
                    str += "Item to do: " + item.Event.GetType().FullName;
                    str += Environment.NewLine;
                    str += item.Event.ToString();
                }

                lastIndex = m_LastDoneIndex;
                if (lastIndex >= 0)
                {
                    HistoryItem item = m_list[lastIndex];
                    str += Environment.NewLine;
                    str += "Item to undo: " + item.Event.GetType().FullName;
                    str += Environment.NewLine;
                    str += item.Event.ToString();
                }
            }
            catch (Exception ex)
            {
                str += Environment.NewLine;
                str += ex.ToString();
            }
            return str;
        }
        #region IEnumerable<HistoryItem> Members
        /// <summary>
        /// Enumerates every item, done and waiting, in list order.
        /// </summary>
        public IEnumerator<HistoryItem> GetEnumerator()
        {
            return m_list.GetEnumerator();
        }
        #endregion


        #region IEnumerable Members
        IEnumerator IEnumerable.GetEnumerator()
        {
            return m_list.GetEnumerator();
        }
        #endregion
    }
    #endregion	//  SmEventHistory

    #region HistoryItem
    public class HistoryItem
    {
        IHistoryEvent _Event;
        /// <summary>
        /// True once done.  False means that it can be done: it
        /// has been undone or never done.
        /// </summary>
        bool m_done;

        public HistoryItem(IHistoryEvent evt)
        {
            m_done = false; // Not done yet
            _Event = evt;
        }
        public IHistoryEvent Event { get { return _Event; } }

        public bool CanDo { get { return !m_done; } }

        /// <summary>
        /// Does the event if it is not done yet.
        /// </summary>
        public bool Do(IRuntime rt)
        {
            // When the item is already done, the event is not called again, and the method still
            // reports true.
            if (CanDo)
                m_done = _Event.Do(rt);

            // Returns whether the item is now done, which is the event's own success result when
            // the event ran.
            return CanUndo;
        }

        public bool CanUndo { get { return m_done; } }

        /// <summary>
        /// Undoes the event if it is done.
        /// </summary>
        public bool Undo(IRuntime rt)
        {
            if (CanUndo)
                m_done = !_Event.Undo(rt);

            // Returns true when the item is now not done, including when it was never done.
            return CanDo;
        }
    }
    #endregion	//  HistoryItem

}
