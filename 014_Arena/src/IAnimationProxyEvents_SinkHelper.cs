/*
 * Receives every IAnimationProxyEvents callback and passes its arguments unchanged, in order, to
 * the matching public delegate field. Each method checks only its own delegate. If that field is
 * null, the call returns without doing anything, so a consumer can attach handlers for just the
 * events it cares about. Control always takes the same path: from the interface method, through
 * one null check, to one delegate call, and no method touches any other field. Apart from the
 * cookie, the helper holds no state beyond these delegate references.
 */
using System.Runtime.InteropServices;

namespace Arena
{
  /// <summary>
  /// ClassInterfaceType.None stops COM interop from generating a class interface, so COM clients
  /// reach the object only through IAnimationProxyEvents, and FHidden marks the type as hidden in a
  /// type library.
  /// </summary>
  [ClassInterface(ClassInterfaceType.None)]
  [TypeLibType(TypeLibTypeFlags.FHidden)]
  public sealed class IAnimationProxyEvents_SinkHelper : IAnimationProxyEvents
  {
    /// <summary>
    /// There is one public delegate field per event method, and each is read at call time, so
    /// assigning or clearing a field takes effect on the next callback without creating a new
    /// helper.
    /// </summary>
    public IAnimationProxyEvents_TimeAdvanceEventHandler m_TimeAdvanceDelegate;
    public IAnimationProxyEvents_SetAttributeEventHandler m_SetAttributeDelegate;
    public IAnimationProxyEvents_StatusEventHandler m_StatusDelegate;
    public IAnimationProxyEvents_InsertInQueueEventHandler m_InsertInQueueDelegate;
    public IAnimationProxyEvents_RemoveFromQueueEventHandler m_RemoveFromQueueDelegate;
    public IAnimationProxyEvents_InsertInStorageEventHandler m_InsertInStorageDelegate;
    public IAnimationProxyEvents_RemoveFromStorageEventHandler m_RemoveFromStorageDelegate;
    public IAnimationProxyEvents_ChangeResourceStateEventHandler m_ChangeResourceStateDelegate;
    public IAnimationProxyEvents_ChangeResourceEntityEventHandler m_ChangeResourceEntityDelegate;
    public IAnimationProxyEvents_stationEventHandler m_stationDelegate;
    public IAnimationProxyEvents_TransferEventHandler m_TransferDelegate;
    public IAnimationProxyEvents_ChangeTransporterStateEventHandler m_ChangeTransporterStateDelegate;
    public IAnimationProxyEvents_AccessConveyorEventHandler m_AccessConveyorDelegate;
    public IAnimationProxyEvents_ConveyEventHandler m_ConveyDelegate;
    public IAnimationProxyEvents_ExitEventHandler m_ExitDelegate;
    public IAnimationProxyEvents_AccumulateEventHandler m_AccumulateDelegate;
    public IAnimationProxyEvents_SetVelocityEventHandler m_SetVelocityDelegate;
    public IAnimationProxyEvents_AddGuidedEventHandler m_AddGuidedDelegate;
    public IAnimationProxyEvents_UpdateGuidedEventHandler m_UpdateGuidedDelegate;
    public IAnimationProxyEvents_DisposeEventHandler m_DisposeDelegate;
    public IAnimationProxyEvents_ChangeConveyorOwnerEventHandler m_ChangeConveyorOwnerDelegate;
    public IAnimationProxyEvents_InitResourceEventHandler m_InitResourceDelegate;
    public IAnimationProxyEvents_InitTransporterEventHandler m_InitTransporterDelegate;
    public IAnimationProxyEvents_InitGuidedEventHandler m_InitGuidedDelegate;
    public IAnimationProxyEvents_SetTranporterVelocityEventHandler m_SetTranporterVelocityDelegate;
    public IAnimationProxyEvents_CopyPictureEventHandler m_CopyPictureDelegate;
    public IAnimationProxyEvents_MoveResourceEventHandler m_MoveResourceDelegate;
    public IAnimationProxyEvents_StatusErrorEventHandler m_StatusErrorDelegate;
    /// <summary>
    /// Stays zero after construction, because nothing in this class reads or writes it afterwards,
    /// so its meaning comes from whoever assigns it.
    /// </summary>
    public int m_dwCookie;

    /// <summary>
    /// Returns early when no handler is attached, so an unhandled callback is a no-op rather than a
    /// NullReferenceException; otherwise both doubles pass through as received, e.g. (0.5, 10.0)
    /// arrives as (0.5, 10.0).
    /// </summary>
    public void TimeAdvance(double a, double b)
    {
      if (this.m_TimeAdvanceDelegate == null)
        return;
      this.m_TimeAdvanceDelegate(a, b);
    }

    /// <summary>
    /// Uses the same guard-then-forward pattern as every method below: the four ints go to
    /// m_SetAttributeDelegate in the order received, with no validation or range check here.
    /// </summary>
    public void SetAttribute(int a, int b, int c, int d)
    {
      if (this.m_SetAttributeDelegate == null)
        return;
      this.m_SetAttributeDelegate(a, b, c, d);
    }

    /// <summary>
    /// The object argument b is handed to the delegate as the same reference, and this method does
    /// not inspect, convert or wrap it.
    /// </summary>
    public void Status(int a, object b, int c, double d)
    {
      if (this.m_StatusDelegate == null)
        return;
      this.m_StatusDelegate(a, b, c, d);
    }

    public void InsertInQueue(int a, int b, int c)
    {
      if (this.m_InsertInQueueDelegate == null)
        return;
      this.m_InsertInQueueDelegate(a, b, c);
    }

    public void RemoveFromQueue(int a, int b)
    {
      if (this.m_RemoveFromQueueDelegate == null)
        return;
      this.m_RemoveFromQueueDelegate(a, b);
    }

    /// <summary>
    /// InsertInStorage and RemoveFromStorage take the same two ints as RemoveFromQueue, but each
    /// goes to its own delegate, so a handler on one never sees calls to the others.
    /// </summary>
    public void InsertInStorage(int a, int b)
    {
      if (this.m_InsertInStorageDelegate == null)
        return;
      this.m_InsertInStorageDelegate(a, b);
    }

    public void RemoveFromStorage(int a, int b)
    {
      if (this.m_RemoveFromStorageDelegate == null)
        return;
      this.m_RemoveFromStorageDelegate(a, b);
    }

    public void ChangeResourceState(int a, int b)
    {
      if (this.m_ChangeResourceStateDelegate == null)
        return;
      this.m_ChangeResourceStateDelegate(a, b);
    }

    public void ChangeResourceEntity(int a, int b, int c)
    {
      if (this.m_ChangeResourceEntityDelegate == null)
        return;
      this.m_ChangeResourceEntityDelegate(a, b, c);
    }

    public void station(int a, int b, int c, int d)
    {
      if (this.m_stationDelegate == null)
        return;
      this.m_stationDelegate(a, b, c, d);
    }

    /// <summary>
    /// Ten arguments are forwarded by position, so the delegate signature must keep doubles in the
    /// fourth and tenth places; a handler with a different order would not compile against this
    /// call.
    /// </summary>
    public void Transfer(
      int a,
      int b,
      int c,
      double d,
      int e,
      int f,
      int g,
      int h,
      int i,
      double j)
    {
      if (this.m_TransferDelegate == null)
        return;
      this.m_TransferDelegate(a, b, c, d, e, f, g, h, i, j);
    }

    public void ChangeTransporterState(int a, int b, int c)
    {
      if (this.m_ChangeTransporterStateDelegate == null)
        return;
      this.m_ChangeTransporterStateDelegate(a, b, c);
    }

    public void AccessConveyor(int a, int b, int c, int d)
    {
      if (this.m_AccessConveyorDelegate == null)
        return;
      this.m_AccessConveyorDelegate(a, b, c, d);
    }

    /// <summary>
    /// Nine arguments, with the single double in fifth place (e), and each position maps one-to-one
    /// onto the parameters of m_ConveyDelegate.
    /// </summary>
    public void Convey(
      int a,
      int b,
      int c,
      int d,
      double e,
      int f,
      int g,
      int h,
      int i)
    {
      if (this.m_ConveyDelegate == null)
        return;
      this.m_ConveyDelegate(a, b, c, d, e, f, g, h, i);
    }

    public void Exit(int a, int b, int c)
    {
      if (this.m_ExitDelegate == null)
        return;
      this.m_ExitDelegate(a, b, c);
    }

    public void Accumulate(int a, int b, int c)
    {
      if (this.m_AccumulateDelegate == null)
        return;
      this.m_AccumulateDelegate(a, b, c);
    }

    /// <summary>
    /// Takes an int and a double, unlike SetTranporterVelocity below, which puts a second int
    /// before the double.
    /// </summary>
    public void SetVelocity(int a, double b)
    {
      if (this.m_SetVelocityDelegate == null)
        return;
      this.m_SetVelocityDelegate(a, b);
    }

    public void AddGuided(int a, int b, int c, int d)
    {
      if (this.m_AddGuidedDelegate == null)
        return;
      this.m_AddGuidedDelegate(a, b, c, d);
    }

    /// <summary>
    /// Eight ints followed by one double in last place, all forwarded unchanged to
    /// m_UpdateGuidedDelegate.
    /// </summary>
    public void UpdateGuided(
      int a,
      int b,
      int c,
      int d,
      int e,
      int f,
      int g,
      int h,
      double i)
    {
      if (this.m_UpdateGuidedDelegate == null)
        return;
      this.m_UpdateGuidedDelegate(a, b, c, d, e, f, g, h, i);
    }

    /// <summary>
    /// Only forwards a to m_DisposeDelegate; it releases nothing held by this helper and leaves
    /// every delegate field as it was.
    /// </summary>
    public void Dispose(int a)
    {
      if (this.m_DisposeDelegate == null)
        return;
      this.m_DisposeDelegate(a);
    }

    public void ChangeConveyorOwner(int a, int b, int c)
    {
      if (this.m_ChangeConveyorOwnerDelegate == null)
        return;
      this.m_ChangeConveyorOwnerDelegate(a, b, c);
    }

    /// <summary>
    /// Forwards two ints, and if only some of the Init delegates are attached, the other
    /// initialisation calls are silently ignored.
    /// </summary>
    public void InitResource(int a, int b)
    {
      if (this.m_InitResourceDelegate == null)
        return;
      this.m_InitResourceDelegate(a, b);
    }

    public void InitTransporter(int a, int b, int c, int d)
    {
      if (this.m_InitTransporterDelegate == null)
        return;
      this.m_InitTransporterDelegate(a, b, c, d);
    }

    /// <summary>
    /// Eight ints and no double, whereas InitResource and InitTransporter take two and four ints
    /// respectively.
    /// </summary>
    public void InitGuided(int a, int b, int c, int d, int e, int f, int g, int h)
    {
      if (this.m_InitGuidedDelegate == null)
        return;
      this.m_InitGuidedDelegate(a, b, c, d, e, f, g, h);
    }

    /// <summary>
    /// The method name, its field and its delegate type all share this spelling, so renaming any
    /// one of them alone breaks the build.
    /// </summary>
    public void SetTranporterVelocity(int a, int b, double c)
    {
      if (this.m_SetTranporterVelocityDelegate == null)
        return;
      this.m_SetTranporterVelocityDelegate(a, b, c);
    }

    public void CopyPicture(int a, int b)
    {
      if (this.m_CopyPictureDelegate == null)
        return;
      this.m_CopyPictureDelegate(a, b);
    }

    public void MoveResource(int a, int b, int c, int d)
    {
      if (this.m_MoveResourceDelegate == null)
        return;
      this.m_MoveResourceDelegate(a, b, c, d);
    }

    /// <summary>
    /// A null m_StatusErrorDelegate means the error notification is silently dropped, with nothing
    /// logged or thrown by this helper.
    /// </summary>
    public void StatusError(int a)
    {
      if (this.m_StatusErrorDelegate == null)
        return;
      this.m_StatusErrorDelegate(a);
    }

    /// <summary>
    /// Internal, so only code in this assembly can create a sink; each field already defaults to
    /// null or zero, and the explicit assignments restate that starting state so that every event
    /// begins unhandled.
    /// </summary>
    internal IAnimationProxyEvents_SinkHelper()
    {
      this.m_dwCookie = 0;
      this.m_TimeAdvanceDelegate = (IAnimationProxyEvents_TimeAdvanceEventHandler) null;
      this.m_SetAttributeDelegate = (IAnimationProxyEvents_SetAttributeEventHandler) null;
      this.m_StatusDelegate = (IAnimationProxyEvents_StatusEventHandler) null;
      this.m_InsertInQueueDelegate = (IAnimationProxyEvents_InsertInQueueEventHandler) null;
      this.m_RemoveFromQueueDelegate = (IAnimationProxyEvents_RemoveFromQueueEventHandler) null;
      this.m_InsertInStorageDelegate = (IAnimationProxyEvents_InsertInStorageEventHandler) null;
      this.m_RemoveFromStorageDelegate = (IAnimationProxyEvents_RemoveFromStorageEventHandler) null;
      this.m_ChangeResourceStateDelegate = (IAnimationProxyEvents_ChangeResourceStateEventHandler) null;
      this.m_ChangeResourceEntityDelegate = (IAnimationProxyEvents_ChangeResourceEntityEventHandler) null;
      this.m_stationDelegate = (IAnimationProxyEvents_stationEventHandler) null;
      this.m_TransferDelegate = (IAnimationProxyEvents_TransferEventHandler) null;
      this.m_ChangeTransporterStateDelegate = (IAnimationProxyEvents_ChangeTransporterStateEventHandler) null;
      this.m_AccessConveyorDelegate = (IAnimationProxyEvents_AccessConveyorEventHandler) null;
      this.m_ConveyDelegate = (IAnimationProxyEvents_ConveyEventHandler) null;
      this.m_ExitDelegate = (IAnimationProxyEvents_ExitEventHandler) null;
      this.m_AccumulateDelegate = (IAnimationProxyEvents_AccumulateEventHandler) null;
      this.m_SetVelocityDelegate = (IAnimationProxyEvents_SetVelocityEventHandler) null;
      this.m_AddGuidedDelegate = (IAnimationProxyEvents_AddGuidedEventHandler) null;
      this.m_UpdateGuidedDelegate = (IAnimationProxyEvents_UpdateGuidedEventHandler) null;
      this.m_DisposeDelegate = (IAnimationProxyEvents_DisposeEventHandler) null;
      this.m_ChangeConveyorOwnerDelegate = (IAnimationProxyEvents_ChangeConveyorOwnerEventHandler) null;
      this.m_InitResourceDelegate = (IAnimationProxyEvents_InitResourceEventHandler) null;
      this.m_InitTransporterDelegate = (IAnimationProxyEvents_InitTransporterEventHandler) null;
      this.m_InitGuidedDelegate = (IAnimationProxyEvents_InitGuidedEventHandler) null;
      this.m_SetTranporterVelocityDelegate = (IAnimationProxyEvents_SetTranporterVelocityEventHandler) null;
      this.m_CopyPictureDelegate = (IAnimationProxyEvents_CopyPictureEventHandler) null;
      this.m_MoveResourceDelegate = (IAnimationProxyEvents_MoveResourceEventHandler) null;
      this.m_StatusErrorDelegate = (IAnimationProxyEvents_StatusErrorEventHandler) null;
    }
  }
}
