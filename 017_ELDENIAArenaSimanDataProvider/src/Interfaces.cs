/*
 * IAnimationContainer is the minimal add-and-remove contract that SegmentLink implements for
 * animations. IAnimationProxyEvents is an IDispatch-only COM interface with 28 callbacks numbered
 * by DispId from 0 to 27. Many delegates in this namespace repeat the parameter lists of these
 * callbacks. Because the interface is dispatch-only, callbacks arrive through IDispatch::Invoke,
 * so the DispIds, not the method names, identify each call. The default member is TimeAdvance,
 * which has DispId 0.
 */
using System;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// Add and Remove take an Animation. Remove returns whether the item was present.
    /// </summary>
    public interface IAnimationContainer
    {
        void Add(Animation item);
        bool Remove(Animation item);
    }
    
    /// <summary>
    /// InterfaceIsIDispatch means there is no vtable layout, so callers can use only late-bound
    /// dispatch.
    /// </summary>
    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), DefaultMember("TimeAdvance"), Guid("EC53AC00-71C8-4AE7-B611-D4107677C2B7"), TypeLibType(TypeLibTypeFlags.FDispatchable)]
    public interface IAnimationProxyEvents
    {
        /// <summary>
        /// InternalCall marks the methods as implemented outside managed code, as an imported COM
        /// interface requires.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0)]
        void TimeAdvance([In] double tnow, [In] double dtime);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1)]
        void SetAttribute([In] int entity, [In] int attribute, [In] int value, [In] int entityType);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(2)]
        void Status([In] int objId, [In] object value, [In] int index, [In] double tnow);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(3)]
        void InsertInQueue([In] int entity, [In] int queue, [In] int rank);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(4)]
        void RemoveFromQueue([In] int entity, [In] int queue);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(5)]
        void InsertInStorage([In] int entity, [In] int storage);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(6)]
        void RemoveFromStorage([In] int entity, [In] int storage);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(7)]
        void ChangeResourceState([In] int resource, [In] int State);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(8)]
        void ChangeResourceEntity([In] int resource, [In] int entity, [In] int units);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(9)]
        void Station([In] int entity, [In] int station, [In] int transporter, [In] int unit);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(10)]
        void Transfer([In] int entity, [In] int beginStation, [In] int endStation, [In] double duration, [In] int Path, [In] int transporter, [In] int unit, [In] int block, [In] int Direction, [In] double velocity);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(11)]
        void ChangeTransporterState([In] int transporter, [In] int unit, [In] int State);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(12)]
        void AccessConveyor([In] int entity, [In] int link, [In] int conveyor, [In] int moving);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(13)]
        void Convey([In] int entity, [In] int beginStation, [In] int endStation, [In] int conveyor, [In] double velocity, [In] int accum, [In] int Distance, [In] int link, [In] int moving);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(14)]
        void Exit([In] int entity, [In] int conveyor, [In] int moving);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(15)]
        void Accumulate([In] int entity, [In] int Go, [In] int Distance);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(16)]
        void SetVelocity([In] int conveyor, [In] double velocity);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(17)]
        void AddGuided([In] int entity, [In] int transporter, [In] int unit, [In] int display);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(18)]
        void UpdateGuided([In] int entity, [In] int transporter, [In] int unit, [In] int linkInx, [In] int linkPos, [In] int linkDir, [In] int linkLen, [In] int action, [In] double velocity);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(19)]
        void DisposeEvent([In] int entity);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(20)]
        void ChangeConveyorOwner([In] int conveyor, [In] int oldEntity, [In] int newEntity);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(21)]
        void InitResource([In] int resource, [In] int State);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(22)]
        void InitTransporter([In] int transporter, [In] int unit, [In] int station, [In] int State);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(23)]
        void InitGuided([In] int entity, [In] int transporter, [In] int unit, [In] int linkInx, [In] int linkPos, [In] int linkDir, [In] int linkLen, [In] int State);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(24)]
        void SetTranporterVelocity([In] int transporter, [In] int unit, [In] double velocity);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(25)]
        void CopyPicture([In] int oldEntity, [In] int newEntity);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(26)]
        void MoveResource([In] int resource, [In] int entity, [In] int oldPosition, [In] int newPosition);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(27)]
        void StatusError([In] int objId);
    }
}
