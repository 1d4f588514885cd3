/*
 * Declares COM interop contracts for a host application's automation objects: a collection of
 * connections, a single connection, the application object, and two outgoing event interfaces. The
 * ComImport and Guid attributes make the runtime bind calls to existing COM objects by interface
 * identifier instead of implementing anything here. Interfaces without an InterfaceType attribute
 * default to dual, so calls go through vtable slots in declaration order. The two event interfaces
 * are dispatch-only, so the event source reaches them by DispId. One delegate per event method
 * follows, matching each event's parameter list.
 */
namespace Arena
{
	using System;
	using System.Runtime.InteropServices;
  using System.Collections;
  using System.Reflection;

  [ComImport, Guid("F8959801-1D22-11D0-BE84-0020AF0F614B"), TypeLibType(4160)]
  public interface IConnections : IEnumerable
  {
    /// <summary>
    /// Omitting start passes 1, because Optional is paired with DefaultParameterValue(1). The text
    /// goes across as a BSTR, and findType is an enum whose values are defined elsewhere in the
    /// namespace.
    /// </summary>
    [DispId(0x60020004)]
    int Find([In] smFindType findType, [In, MarshalAs(UnmanagedType.BStr)] string text, [In, Optional, DefaultParameterValue(1)] int start);
    
		/// <summary>
		/// Both modules are marshaled as IDispatch pointers, so any dispatch-capable object can be
		/// passed. The six optional arguments travel as VARIANTs, which lets callers pass whatever
		/// type the COM side accepts or leave them out.
		/// </summary>
		[DispId(0x60020005)]
		[return: MarshalAs(UnmanagedType.Interface)]
    Connection Create([In, MarshalAs(UnmanagedType.IDispatch)] object srcModule, [In, MarshalAs(UnmanagedType.IDispatch)] object destModule, [In, Optional, MarshalAs(UnmanagedType.Struct)] object srcOperand, [In, Optional, MarshalAs(UnmanagedType.Struct)] object destOperand, [In, Optional, MarshalAs(UnmanagedType.Struct)] object srcRepeatIndex, [In, Optional, MarshalAs(UnmanagedType.Struct)] object destRepeatIndex, [In, Optional, MarshalAs(UnmanagedType.Struct)] object xPoints, [In, Optional, MarshalAs(UnmanagedType.Struct)] object yPoints);

    /// <summary>
    /// DispId -4 is the standard COM new-enum identifier. The custom marshaler wraps the returned
    /// IEnumVARIANT as an IEnumerator, which is what lets a foreach loop run over an IConnections
    /// instance through IEnumerable.
    /// </summary>
    [TypeLibFunc((short) 1), DispId(-4)]
    [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType = "System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
    IEnumerator GetEnumerator();
  }

  /// <summary>
  /// The dual interface is bound by vtable, so inserting or reordering these getters changes which
  /// COM slot each one calls. Every member here returns an interface pointer rather than a value.
  /// </summary>
  [ComImport, Guid("F8959803-1D22-11D0-BE84-0020AF0F614B"), TypeLibType(4160), DefaultMember("shape")]
  public interface IConnection
  {
    /// <summary>
    /// Source and Destination return Module objects, while From, To and the two connection-point
    /// getters return shape objects.
    /// </summary>
    [DispId(0x60020003), TypeLibFunc((short) 0x40)]
		[return: MarshalAs(UnmanagedType.Interface)]
    Module Source();
    
    [DispId(0x60020004), TypeLibFunc((short) 0x40)]
		[return: MarshalAs(UnmanagedType.Interface)]
    Module Destination();
    
    [DispId(0x60020007)]
		[return: MarshalAs(UnmanagedType.Interface)]
    shape From();
    
    [DispId(0x60020008)]
		[return: MarshalAs(UnmanagedType.Interface)]
    shape To();
    
    [DispId(0x60020009)]
		[return: MarshalAs(UnmanagedType.Interface)]
    shape SourceConnectionPoint();
    
    [DispId(0x6002000a)]
		[return: MarshalAs(UnmanagedType.Interface)]
    shape DestinationConnectionPoint();
 
  }
  
  /// <summary>
  /// This dispatch-only outgoing interface has a single event. A sink implementing it receives
  /// StatusNotification by its DispId, with the text marshaled as a BSTR.
  /// </summary>
  [ComImport, TypeLibType(0x1000), Guid("1A931461-CBED-11D2-84FD-00104BDE02F4"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
  public interface IArenaEvents
  {
     /// <summary>
     /// The arguments arrive positionally. Swapping nType and nInfo would compile but mix up the
     /// two integers without any error.
     /// </summary>
     [DispId(0x60020000)]
     void StatusNotification([In] int nType, [In] int nInfo, [In, MarshalAs(UnmanagedType.BStr)] string sText);
  }

  /// <summary>
  /// This is the application automation object. As a dual interface, its method order must follow
  /// the COM vtable, and DefaultMember names the member that late-bound callers reach by default.
  /// </summary>
  [ComImport, Guid("8D07D922-CC9C-11CF-ABE1-F1615BB39860"), TypeLibType(0x1040), DefaultMember("Name")]
  public interface IArenaApp
  {
    [DispId(0x60020009)]
    void Quit();
    [DispId(0x6002000a)]
    void Activate();
    
    /// <summary>
    /// The window style is passed as an enum value, so only values that enum defines are meaningful
    /// here.
    /// </summary>
    [DispId(0x6002000b)]
    void Show([In] smWindowStyleType style);

    [DispId(0x6002000f)]
    void refresh();

    /// <summary>
    /// The option selects what is filtered and nValue is its setting. Both are passed straight
    /// through to the COM object.
    /// </summary>
    [DispId(0x60020010), TypeLibFunc((short) 0x40)]
    void EventFilter([In] smEventFilterOption nOption, [In] int nValue);

    [DispId(0x60020011), TypeLibFunc((short) 0x40)]
    bool HasFeature([In] int feature);

    [DispId(0x60020013)]
    void InvokeAddIn([In, MarshalAs(UnmanagedType.BStr)] string AddInName);

    [DispId(0x60020014)]
    void SetStatusBarText([In, MarshalAs(UnmanagedType.BStr)] string text);

    [DispId(0x60020016), TypeLibFunc((short) 0x40)]
    void OptQuestClosed();

    [DispId(0x60020017), TypeLibFunc((short) 0x40)]
    void OptQuestOpened();

    /// <summary>
    /// The Model goes across as an interface pointer, and the result comes back as a Visualization
    /// interface.
    /// </summary>
    [DispId(0x60020019), TypeLibFunc((short) 0x40)]
		[return: MarshalAs(UnmanagedType.Interface)]
    Visualization GetVisualization([In, MarshalAs(UnmanagedType.Interface)] Model Model);
  }

  /// <summary>
  /// This dispatch-only event interface carries 28 events with DispIds 0 through 0x1b and no gaps.
  /// TimeAdvance has DispId 0, the dispatch default value, which matches DefaultMember. A sink must
  /// keep each DispId and parameter list exactly as declared, because the source invokes by number
  /// and passes arguments by position.
  /// </summary>
  [ComImport, Guid("EC53AC00-71C8-4AE7-B611-D4107677C2B7"), TypeLibType(0x1010), DefaultMember("TimeAdvance"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
  public interface IAnimationProxyEvents
  {
    [DispId(0)]
    void TimeAdvance([In] double tnow, [In] double dtime);

    [DispId(1)]
    void SetAttribute([In] int entity, [In] int attribute, [In] int value, [In] int entityType);
    
		/// <summary>
		/// The value arrives as a VARIANT, so its runtime type varies and handlers must test it
		/// before casting.
		/// </summary>
		[DispId(2)]
    void Status([In] int objId, [In, MarshalAs(UnmanagedType.Struct)] object value, [In] int index, [In] double tnow);
    
		[DispId(3)]
    void InsertInQueue([In] int entity, [In] int queue, [In] int rank);
    
		[DispId(4)]
    void RemoveFromQueue([In] int entity, [In] int queue);
    
		[DispId(5)]
    void InsertInStorage([In] int entity, [In] int storage);
    
		[DispId(6)]
    void RemoveFromStorage([In] int entity, [In] int storage);
    
		[DispId(7)]
    void ChangeResourceState([In] int resource, [In] int State);
    
		[DispId(8)]
    void ChangeResourceEntity([In] int resource, [In] int entity, [In] int units);
    
		[DispId(9)]
    void station([In] int entity, [In] int station, [In] int transporter, [In] int unit);
    
		/// <summary>
		/// All ten arguments are positional. Reordering same-typed ones, such as beginStation and
		/// endStation or duration and velocity, would silently swap their values.
		/// </summary>
		[DispId(10)]
    void Transfer([In] int entity, [In] int beginStation, [In] int endStation, [In] double duration, [In] int Path, [In] int transporter, [In] int unit, [In] int block, [In] int Direction, [In] double velocity);

    [DispId(11)]
    void ChangeTransporterState([In] int transporter, [In] int unit, [In] int State);
    
		[DispId(12)]
    void AccessConveyor([In] int entity, [In] int link, [In] int conveyor, [In] int moving);
    
		/// <summary>
		/// This event mixes one double (velocity) among eight ints. The declared types must match
		/// what the source sends, or the dispatch argument coercion can fail.
		/// </summary>
		[DispId(13)]
    void Convey([In] int entity, [In] int beginStation, [In] int endStation, [In] int conveyor, [In] double velocity, [In] int accum, [In] int Distance, [In] int link, [In] int moving);
    
		[DispId(14)]
    void Exit([In] int entity, [In] int conveyor, [In] int moving);
    
		[DispId(15)]
    void Accumulate([In] int entity, [In] int Go, [In] int Distance);
    
		[DispId(0x10)]
    void SetVelocity([In] int conveyor, [In] double velocity);
    
		[DispId(0x11)]
    void AddGuided([In] int entity, [In] int transporter, [In] int unit, [In] int display);
    
		[DispId(0x12)]
    void UpdateGuided([In] int entity, [In] int transporter, [In] int unit, [In] int linkInx, [In] int linkPos, [In] int linkDir, [In] int linkLen, [In] int action, [In] double velocity);
    
		/// <summary>
		/// A class implementing this interface gains a Dispose(int) method. It is an unrelated
		/// overload and does not implement IDisposable.
		/// </summary>
		[DispId(0x13)]
    void Dispose([In] int entity);
    
		[DispId(20)]
    void ChangeConveyorOwner([In] int conveyor, [In] int oldEntity, [In] int newEntity);
    
		[DispId(0x15)]
    void InitResource([In] int resource, [In] int State);
    
		[DispId(0x16)]
    void InitTransporter([In] int transporter, [In] int unit, [In] int station, [In] int State);
    
		[DispId(0x17)]
    void InitGuided([In] int entity, [In] int transporter, [In] int unit, [In] int linkInx, [In] int linkPos, [In] int linkDir, [In] int linkLen, [In] int State);
    
		[DispId(0x18)]
    void SetTranporterVelocity([In] int transporter, [In] int unit, [In] double velocity);
    
		[DispId(0x19)]
    void CopyPicture([In] int oldEntity, [In] int newEntity);
    
		/// <summary>
		/// The old and new positions let a handler move the resource from one slot to another
		/// without keeping its own record of where the resource was.
		/// </summary>
		[DispId(0x1a)]
    void MoveResource([In] int resource, [In] int entity, [In] int oldPosition, [In] int newPosition);
    
		[DispId(0x1b)]
    void StatusError([In] int objId);

  }

  /// <summary>
  /// Each delegate copies one event's parameters and marshaling attributes. ComVisible(false) keeps
  /// these delegate types hidden from COM.
  /// </summary>
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_AccessConveyorEventHandler([In] int entity, [In] int link, [In] int conveyor, [In] int moving);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_AccumulateEventHandler([In] int entity, [In] int Go, [In] int Distance);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_AddGuidedEventHandler([In] int entity, [In] int transporter, [In] int unit, [In] int display);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_ChangeConveyorOwnerEventHandler([In] int conveyor, [In] int oldEntity, [In] int newEntity);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_ChangeResourceEntityEventHandler([In] int resource, [In] int entity, [In] int units);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_ChangeResourceStateEventHandler([In] int resource, [In] int State);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_ChangeTransporterStateEventHandler([In] int transporter, [In] int unit, [In] int State);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_ConveyEventHandler([In] int entity, [In] int beginStation, [In] int endStation, [In] int conveyor, [In] double velocity, [In] int accum, [In] int Distance, [In] int link, [In] int moving);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_CopyPictureEventHandler([In] int oldEntity, [In] int newEntity);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_DisposeEventHandler([In] int entity);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_ExitEventHandler([In] int entity, [In] int conveyor, [In] int moving);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_InitGuidedEventHandler([In] int entity, [In] int transporter, [In] int unit, [In] int linkInx, [In] int linkPos, [In] int linkDir, [In] int linkLen, [In] int State);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_InitResourceEventHandler([In] int resource, [In] int State);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_InitTransporterEventHandler([In] int transporter, [In] int unit, [In] int station, [In] int State);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_InsertInQueueEventHandler([In] int entity, [In] int queue, [In] int rank);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_InsertInStorageEventHandler([In] int entity, [In] int storage);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_MoveResourceEventHandler([In] int resource, [In] int entity, [In] int oldPosition, [In] int newPosition);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_RemoveFromQueueEventHandler([In] int entity, [In] int queue);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_RemoveFromStorageEventHandler([In] int entity, [In] int storage);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_SetAttributeEventHandler([In] int entity, [In] int attribute, [In] int value, [In] int entityType);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_SetTranporterVelocityEventHandler([In] int transporter, [In] int unit, [In] double velocity);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_SetVelocityEventHandler([In] int conveyor, [In] double velocity);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_StatusErrorEventHandler([In] int objId);
  /// <summary>
  /// The MarshalAs(Struct) attribute is repeated here, so value keeps its VARIANT marshaling when
  /// the delegate signature is used for interop.
  /// </summary>
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_StatusEventHandler([In] int objId, [In, MarshalAs(UnmanagedType.Struct)] object value, [In] int index, [In] double tnow);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_TimeAdvanceEventHandler([In] double tnow, [In] double dtime);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_TransferEventHandler([In] int entity, [In] int beginStation, [In] int endStation, [In] double duration, [In] int Path, [In] int transporter, [In] int unit, [In] int block, [In] int Direction, [In] double velocity);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_UpdateGuidedEventHandler([In] int entity, [In] int transporter, [In] int unit, [In] int linkInx, [In] int linkPos, [In] int linkDir, [In] int linkLen, [In] int action, [In] double velocity);
  [ComVisible(false)]
  public delegate void IAnimationProxyEvents_stationEventHandler([In] int entity, [In] int station, [In] int transporter, [In] int unit);

  /// <summary>
  /// This delegate mirrors IArenaEvents.StatusNotification, including the BSTR marshaling of sText.
  /// </summary>
  [ComVisible(false)]
  public delegate void IArenaEvents_StatusNotificationEventHandler([In] int nType, [In] int nInfo, [In, MarshalAs(UnmanagedType.BStr)] string sText);
}
