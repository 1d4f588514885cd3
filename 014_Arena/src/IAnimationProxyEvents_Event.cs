/*
 * Exposes the callbacks of the IAnimationProxyEvents source interface as .NET events.
 * ComEventInterface ties this interface to IAnimationProxyEvents_EventProvider, which the runtime
 * uses to connect the handlers that callers add with += and remove with -=. The provider keeps a
 * sink helper for each connection, and its clean-up unadvises each sink by its m_dwCookie before
 * dropping the connection point, after which the source calls no handler.
 */
using System.Runtime.InteropServices;

namespace Arena
{
    /// <summary>
    /// Events of IAnimationProxyEvents as .NET events (one per callback of the animation proxy).
    /// </summary>
    [ComVisible(false), ComEventInterface(typeof(IAnimationProxyEvents), typeof(IAnimationProxyEvents_EventProvider))]
    public interface IAnimationProxyEvents_Event
    {
        event IAnimationProxyEvents_TimeAdvanceEventHandler TimeAdvance;
        event IAnimationProxyEvents_SetAttributeEventHandler SetAttribute;
        event IAnimationProxyEvents_StatusEventHandler Status;
        event IAnimationProxyEvents_InsertInQueueEventHandler InsertInQueue;
        event IAnimationProxyEvents_RemoveFromQueueEventHandler RemoveFromQueue;
        event IAnimationProxyEvents_InsertInStorageEventHandler InsertInStorage;
        event IAnimationProxyEvents_RemoveFromStorageEventHandler RemoveFromStorage;
        event IAnimationProxyEvents_ChangeResourceStateEventHandler ChangeResourceState;
        event IAnimationProxyEvents_ChangeResourceEntityEventHandler ChangeResourceEntity;
        /// <summary>
        /// The name station is lowercase as declared; C# event names are case-sensitive, so
        /// handlers must use this exact spelling.
        /// </summary>
        event IAnimationProxyEvents_stationEventHandler station;
        event IAnimationProxyEvents_TransferEventHandler Transfer;
        event IAnimationProxyEvents_ChangeTransporterStateEventHandler ChangeTransporterState;
        event IAnimationProxyEvents_AccessConveyorEventHandler AccessConveyor;
        event IAnimationProxyEvents_ConveyEventHandler Convey;
        event IAnimationProxyEvents_ExitEventHandler Exit;
        event IAnimationProxyEvents_AccumulateEventHandler Accumulate;
        event IAnimationProxyEvents_SetVelocityEventHandler SetVelocity;
        event IAnimationProxyEvents_AddGuidedEventHandler AddGuided;
        event IAnimationProxyEvents_UpdateGuidedEventHandler UpdateGuided;
        /// <summary>
        /// Dispose here is an event that the animation source raises, not the provider's Dispose
        /// that runs the unadvise clean-up; handlers attach to it like any other event here.
        /// </summary>
        event IAnimationProxyEvents_DisposeEventHandler Dispose;
        event IAnimationProxyEvents_ChangeConveyorOwnerEventHandler ChangeConveyorOwner;
        event IAnimationProxyEvents_InitResourceEventHandler InitResource;
        event IAnimationProxyEvents_InitTransporterEventHandler InitTransporter;
        event IAnimationProxyEvents_InitGuidedEventHandler InitGuided;
        event IAnimationProxyEvents_SetTranporterVelocityEventHandler SetTranporterVelocity;
        event IAnimationProxyEvents_CopyPictureEventHandler CopyPicture;
        event IAnimationProxyEvents_MoveResourceEventHandler MoveResource;
        event IAnimationProxyEvents_StatusErrorEventHandler StatusError;
    }
}
