/*
 * Declares delegate types and two enumerations for the provider's events. Most delegates copy the
 * parameter lists of callbacks in IAnimationProxyEvents, including the In and MarshalAs
 * attributes, so a handler written for a delegate has the same shape as the matching COM callback.
 * ArenaStatusEventHandler instead follows the usual sender-and-arguments event pattern.
 */
namespace ELDENIA.Arena.SimanDataProvider
{
    #region Handler Definitions
    public delegate void ArenaStatusEventHandler(object sender, ArenaStatusEventArgs e);
    public delegate void CopyPictureEventHandler([System.Runtime.InteropServices.In]int oldEntity, [System.Runtime.InteropServices.In]int newEntity);
    /// <summary>
    /// The string is marshalled as a BSTR, the COM string type, so it reaches managed code as an
    /// ordinary string.
    /// </summary>
    public delegate void PictureCreateEventHandler([System.Runtime.InteropServices.In]int entity, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.BStr)]string value);
    public delegate void DisposeEventHandler([System.Runtime.InteropServices.In]int entity);
    /// <summary>
    /// The value is marshalled as UnmanagedType.Struct, which is a VARIANT, so any automation type
    /// can arrive in the object parameter. The same four parameters, in the same order, appear on
    /// the Status callback.
    /// </summary>
    public delegate void StatusChangedEventHandler([System.Runtime.InteropServices.In]int objId, [System.Runtime.InteropServices.In, System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.Struct)]object value, [System.Runtime.InteropServices.In]int index, [System.Runtime.InteropServices.In]double tnow);
    public delegate void AccessConveyorEventHandler([System.Runtime.InteropServices.In]int entity, [System.Runtime.InteropServices.In]int link, [System.Runtime.InteropServices.In]int conveyor, [System.Runtime.InteropServices.In]int moving);
    /// <summary>
    /// The nine parameters keep the order of the Convey callback, so arguments can be passed
    /// straight through.
    /// </summary>
    public delegate void ConveyEventHandler([System.Runtime.InteropServices.In]int entity, [System.Runtime.InteropServices.In]int beginStation, [System.Runtime.InteropServices.In]int endStation, [System.Runtime.InteropServices.In]int conveyor, [System.Runtime.InteropServices.In]double velocity, [System.Runtime.InteropServices.In]int accum, [System.Runtime.InteropServices.In]int Distance, [System.Runtime.InteropServices.In]int link, [System.Runtime.InteropServices.In]int moving);
    public delegate void ExitEventHandler([System.Runtime.InteropServices.In]int entity, [System.Runtime.InteropServices.In]int conveyor, [System.Runtime.InteropServices.In]int moving);
    public delegate void AccumulateEventHandler([System.Runtime.InteropServices.In]int entity, [System.Runtime.InteropServices.In]int Go, [System.Runtime.InteropServices.In]int Distance);
    public delegate void AddGuidedEventHandler([System.Runtime.InteropServices.In]int entity, [System.Runtime.InteropServices.In]int transporter, [System.Runtime.InteropServices.In]int unit, [System.Runtime.InteropServices.In]int display);
    public delegate void ChangeConveyorOwnerEventHandler([System.Runtime.InteropServices.In] int conveyor, [System.Runtime.InteropServices.In]int oldEntity, [System.Runtime.InteropServices.In]int newEntity);
    public delegate void ChangeResourceStateEventHandler([System.Runtime.InteropServices.In] int resource, [System.Runtime.InteropServices.In]int State);
    public delegate void ChangeTransporterStateEventHandler([System.Runtime.InteropServices.In]int transporter, [System.Runtime.InteropServices.In]int unit, [System.Runtime.InteropServices.In]int State);
    public delegate void ChangeResourceEntityEventHandler([System.Runtime.InteropServices.In]int resource, [System.Runtime.InteropServices.In]int entity, [System.Runtime.InteropServices.In]int units);
    #endregion
    

    #region Enumerations

    /// <summary>
    /// No values are given explicitly, so Seconds through Days take 0 to 3 in declaration order.
    /// </summary>
    public enum EngineTimeUnits
    {
        Seconds,
        Minutes,
        Hours,
        Days
    }

    /// <summary>
    /// The two members take 0 and 1, and each one covers two kinds of change.
    /// </summary>
    public enum ChangeType
    {
        AddedInserted,
        RemovedCleared
    }

    #endregion
}
