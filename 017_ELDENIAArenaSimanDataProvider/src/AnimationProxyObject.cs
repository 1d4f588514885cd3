/*
 * Wraps a COM animation proxy object so that .NET code can read its tables and handle its
 * callbacks as ordinary events. The constructor gives both this instance and the COM object to a
 * SinkHelper and subscribes at once, so callbacks can arrive as soon as construction returns.
 * Incoming callbacks land on the explicit IAnimationProxyEvents methods, and each one re-raises
 * the matching public event with the same arguments. The table properties read straight through
 * the helper's ComObject. Dispose unsubscribes, releases the COM wrapper and clears the helper,
 * and after that the table properties can no longer be used.
 */
using System;
using System.Runtime.InteropServices;
using System.Diagnostics.CodeAnalysis;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// Gives this type a fixed COM class identifier instead of one generated by the runtime.
    /// </summary>
    [GuidAttribute("EAF83CC7-2BC3-4580-8D2A-D03EA6DCF79C")]
    public class AnimationProxyObject : IAnimationProxy, IAnimationProxyEvents, IDisposable
    {
        /// <summary>
        /// Holds this object as the event sink together with the wrapped COM object. It is set once
        /// in the constructor and set to null by Dispose, and that null is the only disposed-state
        /// marker the class keeps.
        /// </summary>
        private SinkHelper<IAnimationProxyEvents, IAnimationProxy> m_helper;

        #region Events

        /// <summary>
        /// Each event is raised only from the explicit interface method of the same name below.
        /// While an event has no subscribers its field is null, and the callback is dropped.
        /// </summary>
        public event AccessConveyorEventHandler AccessConveyor;
        public event AccumulateEventHandler Accumulate;
        public event AddGuidedEventHandler AddGuided;
        public event ChangeConveyorOwnerEventHandler ChangeConveyorOwner;
        public event ChangeResourceEntityEventHandler ChangeResourceEntity;
        public event ChangeResourceStateEventHandler ChangeResourceState;
        public event ChangeTransporterStateEventHandler ChangeTransporterState;
        public event ConveyEventHandler Convey;
        public event CopyPictureEventHandler CopyPicture;
        public event DisposeEventHandler DisposeEvent;
        public event ExitEventHandler Exit;
        public event InitGuidedEventHandler InitGuided;
        public event InitResourceEventHandler InitResource;
        public event InitTransporterEventHandler InitTransporter;
        public event InsertInQueueEventHandler InsertInQueue;
        public event InsertInStorageEventHandler InsertInStorage;
        public event MoveResourceEventHandler MoveResource;
        public event RemoveFromQueueEventHandler RemoveFromQueue;
        public event RemoveFromStorageEventHandler RemoveFromStorage;
        public event SetAttributeEventHandler SetAttribute;
        public event SetTranporterVelocityEventHandler SetTranporterVelocity;
        public event SetVelocityEventHandler SetVelocity;
        public event StationEventHandler Station;
        public event StatusEventHandler Status;
        public event StatusErrorEventHandler StatusError;
        public event TimeAdvanceEventHandler TimeAdvance;
        public event TransferEventHandler Transfer;
        public event UpdateGuidedEventHandler UpdateGuided;

        #endregion

        /// <summary>
        /// Subscribe is called before the constructor returns. Any callback that arrives before a
        /// caller attaches a handler finds a null event and is silently lost.
        /// </summary>
        public AnimationProxyObject(object comAnimationProxy)
        {
            m_helper = new SinkHelper<IAnimationProxyEvents, IAnimationProxy>(this, comAnimationProxy);
            m_helper.Subscribe();
        }

        public void Dispose()
        {
            // Unsubscribe runs before ReleaseComObject, so the sink is detached while the COM
            // object is still held through its wrapper.
            if (m_helper != null)
            {
                // Remove my event handler
                m_helper.Unsubscribe();

                // Release managed pointer
                if (m_helper.ComObject != null) Marshal.ReleaseComObject(m_helper.ComObject);

                // Clearing the field makes any later Dispose call do nothing. The table properties
                // then throw NullReferenceException, because they dereference m_helper without a
                // check.
                m_helper = null;
            }
        }

        #region Implementation of IAnimationProxy

        /// <summary>
        /// Every table getter calls into the COM object on each access and returns whatever array
        /// it gives back. Nothing is cached here, so each repeated read is another call.
        /// </summary>
        public string[] PictureTable
        {
            get { return m_helper.ComObject.PictureTable; }
        }

        public string[] QueueTable
        {
            get { return m_helper.ComObject.QueueTable; }
        }

        public string[] StorageTable
        {
            get { return m_helper.ComObject.StorageTable; }
        }

        /// <summary>
        /// This table and the other object[] tables return untyped entries, unlike the string[]
        /// name tables. Their element layout is not checked in this class.
        /// </summary>
        public object[] ResourceTable
        {
            get { return m_helper.ComObject.ResourceTable; }
        }

        public string[] StationTable
        {
            get { return m_helper.ComObject.StationTable; }
        }

        public string[] IntersectionTable
        {
            get { return m_helper.ComObject.IntersectionTable; }
        }

        public object[] NetworkLinkTable
        {
            get { return m_helper.ComObject.NetworkLinkTable; }
        }

        public object[] SegmentSetTable
        {
            get { return m_helper.ComObject.SegmentSetTable; }
        }

        public object[] NetworkTable
        {
            get { return m_helper.ComObject.NetworkTable; }
        }

        public object[] ConveyorTable
        {
            get { return m_helper.ComObject.ConveyorTable; }
        }

        public object[] DistanceSetTable
        {
            get { return m_helper.ComObject.DistanceSetTable; }
        }

        public object[] TransporterTable
        {
            get { return m_helper.ComObject.TransporterTable; }
        }

        public object[] StatusExprTable
        {
            get { return m_helper.ComObject.StatusExprTable; }
        }

        public string[] EntityTypeTable
        {
            get { return m_helper.ComObject.EntityTypeTable; }
        }

        #endregion

        #region Implementation of IAnimationProxyEvents

        /// <summary>
        /// The callbacks are explicit implementations because each shares its name with a public
        /// event. As explicit members they can be reached only through an IAnimationProxyEvents
        /// reference, such as the one handed to the helper.
        /// </summary>
        void IAnimationProxyEvents.TimeAdvance(double tnow, double dtime)
        {
            if (TimeAdvance != null) TimeAdvance(tnow, dtime);
        }

        void IAnimationProxyEvents.SetAttribute(int entity, int attribute, int value, int entityType)
        {
            if (SetAttribute != null) SetAttribute(entity, attribute, value, entityType);
        }

        /// <summary>
        /// The value is passed on as an object, unchanged, with index and tnow following in the
        /// same order.
        /// </summary>
        void IAnimationProxyEvents.Status(int objId, object value, int index, double tnow)
        {
            if (Status != null) Status(objId, value, index, tnow);
        }

        void IAnimationProxyEvents.InsertInQueue(int entity, int queue, int rank)
        {
            if (InsertInQueue != null) InsertInQueue(entity, queue, rank);
        }

        void IAnimationProxyEvents.RemoveFromQueue(int entity, int queue)
        {
            if (RemoveFromQueue != null) RemoveFromQueue(entity, queue);
        }

        void IAnimationProxyEvents.InsertInStorage(int entity, int storage)
        {
            if (InsertInStorage != null) InsertInStorage(entity, storage);
        }

        void IAnimationProxyEvents.RemoveFromStorage(int entity, int storage)
        {
            if (RemoveFromStorage != null) RemoveFromStorage(entity, storage);
        }

        void IAnimationProxyEvents.ChangeResourceState(int resource, int State)
        {
            if (ChangeResourceState != null) ChangeResourceState(resource, State);
        }

        void IAnimationProxyEvents.ChangeResourceEntity(int resource, int entity, int units)
        {
            if (ChangeResourceEntity != null) ChangeResourceEntity(resource, entity, units);
        }

        void IAnimationProxyEvents.Station(int entity, int station, int transporter, int unit)
        {
            if (Station != null) Station(entity, station, transporter, unit);
        }

        /// <summary>
        /// All ten arguments are forwarded by position. Most are int, so a different parameter
        /// order in TransferEventHandler would still compile but swap meanings. The order here must
        /// therefore match the delegate.
        /// </summary>
        void IAnimationProxyEvents.Transfer(int entity, int beginStation, int endStation, double duration, int Path, int transporter, int unit, int block, int Direction, double velocity)
        {
            if (Transfer != null) Transfer(entity, beginStation, endStation, duration, Path, transporter, unit, block, Direction, velocity);
        }

        void IAnimationProxyEvents.ChangeTransporterState(int transporter, int unit, int State)
        {
            if (ChangeTransporterState != null) ChangeTransporterState(transporter, unit, State);
        }

        void IAnimationProxyEvents.AccessConveyor(int entity, int link, int conveyor, int moving)
        {
            if (AccessConveyor != null) AccessConveyor(entity, link, conveyor, moving);
        }

        void IAnimationProxyEvents.Convey(int entity, int beginStation, int endStation, int conveyor, double velocity, int accum, int Distance, int link, int moving)
        {
            if (Convey != null) Convey(entity, beginStation, endStation, conveyor, velocity, accum, Distance, link, moving);
        }

        void IAnimationProxyEvents.Exit(int entity, int conveyor, int moving)
        {
            if (Exit != null) Exit(entity, conveyor, moving);
        }

        void IAnimationProxyEvents.Accumulate(int entity, int Go, int Distance)
        {
            if (Accumulate != null) Accumulate(entity, Go, Distance);
        }

        void IAnimationProxyEvents.SetVelocity(int conveyor, double velocity)
        {
            if (SetVelocity != null) SetVelocity(conveyor, velocity);
        }

        void IAnimationProxyEvents.AddGuided(int entity, int transporter, int unit, int display)
        {
            if (AddGuided != null) AddGuided(entity, transporter, unit, display);
        }

        /// <summary>
        /// The same positional rule applies to UpdateGuided's nine arguments and to InitGuided's
        /// eight below.
        /// </summary>
        void IAnimationProxyEvents.UpdateGuided(int entity, int transporter, int unit, int linkInx, int linkPos, int linkDir, int linkLen, int action, double velocity)
        {
            if (UpdateGuided != null) UpdateGuided(entity, transporter, unit, linkInx, linkPos, linkDir, linkLen, action, velocity);
        }

        /// <summary>
        /// This callback is separate from IDisposable.Dispose. It only raises the DisposeEvent
        /// event for the given entity and releases nothing.
        /// </summary>
        void IAnimationProxyEvents.DisposeEvent(int entity)
        {
            if (DisposeEvent != null) DisposeEvent(entity);
        }

        void IAnimationProxyEvents.ChangeConveyorOwner(int conveyor, int oldEntity, int newEntity)
        {
            if (ChangeConveyorOwner != null) ChangeConveyorOwner(conveyor, oldEntity, newEntity);
        }

        void IAnimationProxyEvents.InitResource(int resource, int State)
        {
            if (InitResource != null) InitResource(resource, State);
        }

        void IAnimationProxyEvents.InitTransporter(int transporter, int unit, int station, int State)
        {
            if (InitTransporter != null) InitTransporter(transporter, unit, station, State);
        }

        void IAnimationProxyEvents.InitGuided(int entity, int transporter, int unit, int linkInx, int linkPos, int linkDir, int linkLen, int State)
        {
            if (InitGuided != null) InitGuided(entity, transporter, unit, linkInx, linkPos, linkDir, linkLen, State);
        }

        /// <summary>
        /// Forwards a transporter and unit with their velocity. This differs from SetVelocity,
        /// which takes a conveyor.
        /// </summary>
        void IAnimationProxyEvents.SetTranporterVelocity(int transporter, int unit, double velocity)
        {
            if (SetTranporterVelocity != null) SetTranporterVelocity(transporter, unit, velocity);
        }

        void IAnimationProxyEvents.CopyPicture(int oldEntity, int newEntity)
        {
            if (CopyPicture != null) CopyPicture(oldEntity, newEntity);
        }

        void IAnimationProxyEvents.MoveResource(int resource, int entity, int oldPosition, int newPosition)
        {
            if (MoveResource != null) MoveResource(resource, entity, oldPosition, newPosition);
        }

        /// <summary>
        /// Carries only the object id, unlike Status, which also supplies a value, an index and the
        /// time.
        /// </summary>
        void IAnimationProxyEvents.StatusError(int objId)
        {
            if (StatusError != null) StatusError(objId);
        }

        #endregion
    }
}
