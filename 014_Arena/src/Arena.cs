/*
 * Declares the COM interop surface of a type library for managed callers. The coclass declarations
 * carry GUIDs and extern methods whose bodies the runtime supplies, so each call is dispatched to
 * the underlying COM object by its DispId. The SinkHelper classes implement outgoing event
 * interfaces. When the COM side calls an event method on a sink, the sink forwards the call to a
 * managed delegate held in a public field, if one is assigned. Each sink also exposes a public
 * cookie field that starts at zero.
 */
namespace Arena
{
    using System;
    using System.Collections;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ClassInterfaceType.None stops the runtime from generating a class interface, so COM sees
    /// only the implemented interface, and FHidden keeps the type out of type-library browsers.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class EShapeCEX_SinkHelper : Arena.EShapeCEX
    {
        /// <summary>
        /// Starts at zero, and nothing in this class reads or writes it after construction, so any
        /// other value must be set from outside through the public field.
        /// </summary>
        public int m_dwCookie;

        /// <summary>
        /// Because the constructor is internal, only code in this assembly can create a sink.
        /// </summary>
        internal EShapeCEX_SinkHelper()
        {
            this.m_dwCookie = 0;
        }
    }

    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class IArenaEvents_SinkHelper : Arena.IArenaEvents
    {
        public int m_dwCookie;
        /// <summary>
        /// Stays null until assigned from outside, and while it is null every notification is
        /// dropped.
        /// </summary>
        public Arena.IArenaEvents_StatusNotificationEventHandler m_StatusNotificationDelegate;

        internal IArenaEvents_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_StatusNotificationDelegate = null;
        }

        /// <summary>
        /// Passes the three arguments through unchanged. If no delegate is set, it returns without
        /// doing anything, so the COM caller never sees an error.
        /// </summary>
        public void StatusNotification(int a, int b, string c)
        {
            if (this.m_StatusNotificationDelegate != null)
            {
                this.m_StatusNotificationDelegate(a, b, c);
            }
        }
    }

    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class EEventBIC_SinkHelper : Arena.EEventBIC
    {
        public int m_dwCookie;
        /// <summary>
        /// Null after construction, and while it is null, Fire does nothing.
        /// </summary>
        public Arena.EEventBIC_FireEventHandler m_FireDelegate;

        internal EEventBIC_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_FireDelegate = null;
        }

        /// <summary>
        /// Invokes the delegate with no arguments, and only when one is assigned.
        /// </summary>
        public void Fire()
        {
            if (this.m_FireDelegate != null)
            {
                this.m_FireDelegate();
            }
        }
    }

    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class EShapeBIC_SinkHelper : Arena.EShapeBIC
    {
        public int m_dwCookie;
        /// <summary>
        /// Move and Resize each have their own delegate, so either event can be handled without the
        /// other.
        /// </summary>
        public Arena.EShapeBIC_MoveEventHandler m_MoveDelegate;
        public Arena.EShapeBIC_ResizeEventHandler m_ResizeDelegate;

        internal EShapeBIC_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_MoveDelegate = null;
            this.m_ResizeDelegate = null;
        }

        /// <summary>
        /// Runs only the move delegate, and a missing delegate turns the call into a no-op.
        /// </summary>
        public void Move()
        {
            if (this.m_MoveDelegate != null)
            {
                this.m_MoveDelegate();
            }
        }

        /// <summary>
        /// Runs only the resize delegate, with the same null check as Move.
        /// </summary>
        public void Resize()
        {
            if (this.m_ResizeDelegate != null)
            {
                this.m_ResizeDelegate();
            }
        }
    }

    [Guid("F9FC9A7E-7887-4C25-A02C-7808998476D7"), ClassInterface(ClassInterfaceType.None), ComImport, ComSourceInterfaces("Arena.IArenaEvents\0\0"), DefaultMember("Name"), TypeLibType(TypeLibTypeFlags.FAppObject | TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FPreDeclId)]
    public partial class ApplicationClass : IArenaApp, Application, IArenaEvents_Event
    {
        /// <summary>
        /// InternalCall with extern means the runtime provides the body. The DispId gives the
        /// member's dispatch identifier in the COM interface. ComSourceInterfaces on the class
        /// names IArenaEvents as the event source that IArenaEvents_SinkHelper implements.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60070009)]
        public virtual extern void Quit();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6007000a)]
        public virtual extern void Activate();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6007000b)]
        public virtual extern void Show([In] smWindowStyleType style);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6007000f)]
        public virtual extern void refresh();
        /// <summary>
        /// TypeLibFunc(0x40) is the FHidden function flag, so this member is hidden from browsers
        /// but still callable.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), TypeLibFunc(0x40), DispId(0x60070010)]
        public virtual extern void EventFilter([In] smEventFilterOption nOption, [In] int nValue);
        [MethodImpl(MethodImplOptions.InternalCall), TypeLibFunc(0x40), DispId(0x60070011)]
        public virtual extern bool HasFeature([In] int feature);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60070013)]
        public virtual extern void InvokeAddIn([In, MarshalAs(UnmanagedType.BStr)] string AddInName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60070014)]
        public virtual extern void SetStatusBarText([In, MarshalAs(UnmanagedType.BStr)] string text);
        [MethodImpl(MethodImplOptions.InternalCall), TypeLibFunc(0x40), DispId(0x60070016)]
        public virtual extern void OptQuestClosed();
        [MethodImpl(MethodImplOptions.InternalCall), TypeLibFunc(0x40), DispId(0x60070017)]
        public virtual extern void OptQuestOpened();
        /// <summary>
        /// The Model argument and the returned Visualization both cross the boundary as COM
        /// interface pointers rather than as copied data.
        /// </summary>
        [TypeLibFunc(0x40), DispId(0x60070019)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern Visualization GetVisualization([In, MarshalAs(UnmanagedType.Interface)] Model Model);
    }

    /// <summary>
    /// DefaultMember("shape") makes the shape member the default when this object is accessed
    /// without a member name.
    /// </summary>
    [DefaultMember("shape"), TypeLibType(TypeLibTypeFlags.FCanCreate), ComImport, Guid("F8959804-1D22-11D0-BE84-0020AF0F614B"), ClassInterface(ClassInterfaceType.None)]
    public class ConnectionClass : IConnection, Connection
    {
        /// <summary>
        /// Source and Destination carry the hidden function flag, while From, To and the
        /// connection-point accessors are visible.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), TypeLibFunc(0x40), DispId(0x60070003)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern Module Source();
        [MethodImpl(MethodImplOptions.InternalCall), TypeLibFunc(0x40), DispId(0x60070004)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern Module Destination();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60070007)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern shape From();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60070008)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern shape To();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60070009)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern shape SourceConnectionPoint();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6007000a)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern shape DestinationConnectionPoint();
    }

    [Guid("F8959802-1D22-11D0-BE84-0020AF0F614B"), ClassInterface(ClassInterfaceType.None), ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class ConnectionsClass : IConnections, Connections, IEnumerable
    {
        /// <summary>
        /// An omitted start argument becomes 1 at the call site, because C# compiles optional
        /// defaults into the caller.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60070004)]
        public virtual extern int Find([In] smFindType findType, [In, MarshalAs(UnmanagedType.BStr)] string text, [In] int start = 1);
        /// <summary>
        /// The two module arguments are marshaled as IDispatch, so they must be dispatchable COM
        /// objects. The optional arguments travel as VARIANTs, and an omitted one is passed as
        /// Type.Missing, which COM receives as a missing parameter.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60070005)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern Connection Create([In, MarshalAs(UnmanagedType.IDispatch)] object srcModule, [In, MarshalAs(UnmanagedType.IDispatch)] object destModule, [MarshalAs(UnmanagedType.Struct), Optional, In] object srcOperand, [MarshalAs(UnmanagedType.Struct), Optional, In] object destOperand, [MarshalAs(UnmanagedType.Struct), Optional, In] object srcRepeatIndex, [Optional, In, MarshalAs(UnmanagedType.Struct)] object destRepeatIndex, [MarshalAs(UnmanagedType.Struct), Optional, In] object xPoints, [Optional, In, MarshalAs(UnmanagedType.Struct)] object yPoints);
        /// <summary>
        /// DispId -4 is the standard enumerator member, and TypeLibFunc(1) marks it restricted. The
        /// custom marshaler wraps the returned COM enumerator as an IEnumerator, so foreach works
        /// over the collection.
        /// </summary>
        [TypeLibFunc(1), DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern IEnumerator GetEnumerator();
    }

    [ComImport, Guid("DD6B8A12-16FC-11D0-BE7F-0020AF0F614B"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class DistancesClass : IDistances, Distances, IEnumerable
    {
        /// <summary>
        /// Behaves the same way as ConnectionsClass.Find, including the default start of 1.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60070004)]
        public virtual extern int Find([In] smFindType findType, [In, MarshalAs(UnmanagedType.BStr)] string text, [In] int start = 1);
        /// <summary>
        /// Rotate and Flip are required. xVals and yVals are optional VARIANTs that are sent as
        /// missing parameters when omitted.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60070005)]
        [return: MarshalAs(UnmanagedType.Interface)]
        public virtual extern Distance Create([In, MarshalAs(UnmanagedType.IDispatch)] object srcStation, [In, MarshalAs(UnmanagedType.IDispatch)] object destStation, [In] bool Rotate, [In] bool Flip, [MarshalAs(UnmanagedType.Struct), Optional, In] object xVals, [Optional, In, MarshalAs(UnmanagedType.Struct)] object yVals);
        /// <summary>
        /// Uses the same enumerator bridging as ConnectionsClass.GetEnumerator.
        /// </summary>
        [TypeLibFunc(1), DispId(-4)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern IEnumerator GetEnumerator();
    }

    /// <summary>
    /// InterfaceIsIDispatch means calls reach the implementer through IDispatch.Invoke with the
    /// DispIds below, not through a vtable.
    /// </summary>
    [ComImport, Guid("26203027-1D20-11D0-B2B5-0020AF6D0CAD"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable)]
    public interface EEventBIC
    {
        /// <summary>
        /// PreserveSig stops the runtime from turning a failure result into an exception for this
        /// call.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall), DispId(1)]
        void Fire();
    }

    /// <summary>
    /// ComVisible(false) keeps this delegate out of COM. Its empty parameter list matches
    /// EEventBIC.Fire, which is why EEventBIC_SinkHelper can store and invoke it directly.
    /// </summary>
    [ComVisible(false)]
    public delegate void EEventBIC_FireEventHandler();
}
