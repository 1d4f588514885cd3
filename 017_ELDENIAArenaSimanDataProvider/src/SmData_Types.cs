/*
 * Declares the managed view of a COM simulation host, along with the event signatures and numeric
 * codes that travel across that boundary. IVisualization is an imported COM interface; the runtime
 * binds its calls to the host object, and it hands back interfaces, COM safe arrays and integer
 * ids. The delegates fix the parameter lists for simulation callbacks. Entities, queues,
 * resources, transporters and stations arrive in them as plain ints. The enums name the integer
 * codes for block kinds, object lists, run and transporter states, and status kinds, so callers
 * can cast between those ints and named values.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.IO;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// ComImport with this Guid makes the runtime build a COM proxy rather than expect a managed
    /// implementation, so the Guid must match the interface id the host registers. For an imported
    /// interface, the declaration order of members sets their vtable slots, with a property's
    /// getter before its setter. Reordering, inserting or removing members shifts every later slot
    /// and makes early-bound calls reach the wrong host method.
    /// </summary>
    [ComImport(), TypeLibType((short)4288)]
    [Guid("ABFC8BEC-C5BF-4E01-921D-D89F801D0E50")]
    public interface IVisualization
    {
        /// <summary>
        /// Each DispId is the id that late-bound callers use to address the member, so these
        /// numbers must stay equal to the ones the host publishes. InternalCall tells the runtime
        /// to supply the body, which here is the COM call itself.
        /// </summary>
        [DispId(0x60020000)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        IAnimationProxy GetAnimationProxy();
        /// <summary>
        /// Read-only; the host returns a COM interface pointer, which the marshaler wraps as the
        /// managed interface.
        /// </summary>
        [DispId(0x60020001)]
        IStatusExpressions StatusExpressions { [return: MarshalAs(UnmanagedType.Interface)][MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x60020001)] get; }
        [DispId(0x60020002)]
        ISimanObjects SimanObjects { [return: MarshalAs(UnmanagedType.Interface)][MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x60020002)] get; }
        /// <summary>
        /// The module definition goes to the host as an interface pointer, and the lookups come
        /// back for that module only.
        /// </summary>
        [DispId(0x60020003)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        IExpressionLookups GetExpressionLookups([In, MarshalAs(UnmanagedType.Interface)] IModuleDefinition moduleDefinition);
        [DispId(0x60020004)]
        [return: MarshalAs(UnmanagedType.Interface)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        IExpressionReplacements GetExpressionReplacements([In, MarshalAs(UnmanagedType.Interface)] IModuleDefinition moduleDefinition);
        /// <summary>
        /// Read/write double; the setter's In marks the value as travelling only to the host.
        /// </summary>
        [DispId(0x60020005)]
        double VisualizationSpeed { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x60020005)] get; [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x60020005)] [param: In] set; }
        [DispId(0x60020006)]
        bool RealTimeMode { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x60020006)] get; [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x60020006)] [param: In] set; }
        /// <summary>
        /// The host returns a SAFEARRAY of VARIANTs, which the marshaler turns into object[]; each
        /// element's runtime type is whatever the host packed, so callers must check it before
        /// casting.
        /// </summary>
        [DispId(0x60020007)]
        [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_VARIANT)]
        object[] GetCustomExpressions([In, MarshalAs(UnmanagedType.Interface)] IModuleDefinition moduleDefinition);
        /// <summary>
        /// The listId is a plain int; SimanObjectSpace has an int underlying type, so a member such
        /// as (int)SimanObjectSpace.QueuesList (16) can be passed here. The result is a SAFEARRAY
        /// of BSTRs unpacked to string[].
        /// </summary>
        [DispId(0x60020008)]
        [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_BSTR)]
        string[] GetSimanObjects([In] int listId);
        /// <summary>
        /// Same list id as GetSimanObjects, plus a name that is marshaled to the host as a BSTR to
        /// narrow the lookup.
        /// </summary>
        [DispId(0x60020009)]
        [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_BSTR)]
        string[] GetSimanObjectsByName([In] int listId, [In, MarshalAs(UnmanagedType.BStr)] string name);
        /// <summary>
        /// Read-only; the running model comes back as a COM interface pointer.
        /// </summary>
        [DispId(0x6002000a)]
        IModel RunningModel { [return: MarshalAs(UnmanagedType.Interface)][MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x6002000a)] get; }
        /// <summary>
        /// The names go out as a SAFEARRAY of BSTRs, and the answer comes back as VARIANTs rather
        /// than strings, so element types must be checked by the caller.
        /// </summary>
        [DispId(0x6002000b)]
        [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_VARIANT)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        object[] GetSimanObjectsByNames([In] int listId, [In, MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_BSTR)] string[] names);
        /// <summary>
        /// Takes no arguments, unlike GetCustomExpressions, and returns a VARIANT array whose
        /// contents depend on the host.
        /// </summary>
        [DispId(0x6002000c)]
        [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_VARIANT)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        object[] GetModuleDefinitionsCustomExpressions();
        /// <summary>
        /// The simulation handle is passed as a 32-bit int; DetachSimulationHandle, which follows
        /// in the next slot, takes no argument.
        /// </summary>
        [DispId(0x6002000d)]
        void AttachSimulationHandle(int hnd);
        [DispId(0x6002000e)]
        void DetachSimulationHandle();
        /// <summary>
        /// Both GetElements and GetModuleLookups return untyped VARIANT arrays and take no input.
        /// </summary>
        [DispId(0x6002000f)]
        [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_VARIANT)]
        object[] GetElements();
        [DispId(0x60020010)]
        [return: MarshalAs(UnmanagedType.SafeArray, SafeArraySubType = VarEnum.VT_VARIANT)]
        object[] GetModuleLookups();
        /// <summary>
        /// This property opens a run of nine read/write boolean filters, with DispIds 0x60020011
        /// through 0x60020019, one per object kind. Each flag is a separate host property, so
        /// setting one does not change the others.
        /// </summary>
        [DispId(0x60020011)]
        bool FilterMmfStatusExpressions { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x60020011)] get; [DispId(0x60020011)] [param: In] [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x60020012)]
        bool FilterMmfInternalStatusExpressions { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x60020012)] get; [DispId(0x60020012)] [param: In] [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x60020013)]
        bool FilterMmfRoutes { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x60020013)] get; [DispId(0x60020013)] [param: In] [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x60020014)]
        bool FilterMmfResources { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x60020014)] get; [DispId(0x60020014)] [param: In] [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x60020015)]
        bool FilterMmfQueues { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x60020015)] get; [DispId(0x60020015)] [param: In] [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x60020016)]
        bool FilterMmfStorages { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x60020016)] get; [DispId(0x60020016)] [param: In] [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x60020017)]
        bool FilterMmfTransporters { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x60020017)] get; [DispId(0x60020017)] [param: In] [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x60020018)]
        bool FilterMmfConveyors { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x60020018)] get; [DispId(0x60020018)] [param: In] [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(0x60020019)]
        bool FilterMmfEntities { [MethodImpl(MethodImplOptions.InternalCall)] [DispId(0x60020019)] get; [DispId(0x60020019)] [param: In] [MethodImpl(MethodImplOptions.InternalCall)] set; }
        /// <summary>
        /// EndModel occupies the last slot, DispId 0x6002001a; any new member must go after it to
        /// keep the earlier slots in place.
        /// </summary>
        [DispId(0x6002001a)]
        void EndModel();
    }

    /// <summary>
    /// The simulation callback delegates pass ints marked In, so receivers get ids and codes by
    /// value and cannot return data through them. For guided transporters, a link is described by
    /// index, position, direction and length.
    /// </summary>
    public delegate void InitGuidedEventHandler([In] int entity, [In] int transporter, [In] int unit, [In] int linkInx, [In] int linkPos, [In] int linkDir, [In] int linkLen, [In] int State);
    /// <summary>
    /// Resources arrive as an integer id together with an integer state code.
    /// </summary>
    public delegate void InitResourceEventHandler([In] int resource, [In] int State);
    public delegate void InitTransporterEventHandler([In] int transporter, [In] int unit, [In] int station, [In] int State);
    /// <summary>
    /// Rank gives the entity's place in the queue, as an integer.
    /// </summary>
    public delegate void InsertInQueueEventHandler([In] int entity, [In] int queue, [In] int rank);
    public delegate void InsertInStorageEventHandler([In] int entity, [In] int storage);
    /// <summary>
    /// Old and new positions are both given, so a receiver can move the resource without keeping
    /// its own copy of the earlier one.
    /// </summary>
    public delegate void MoveResourceEventHandler([In] int resource, [In] int entity, [In] int oldPosition, [In] int newPosition);
    /// <summary>
    /// The three change kinds have explicit values 0 to 2.
    /// </summary>
    public enum ObjectChangeType
    {
        Added = 0,
        Removed = 1,
        Property = 2,
    }

    public delegate void RemoveFromQueueEventHandler([In] int entity, [In] int queue);
    public delegate void RemoveFromStorageEventHandler([In] int entity, [In] int storage);
    /// <summary>
    /// RunMode and TimeEngineState use the same names for the same values, 0 to 3, so an int cast
    /// converts one into the other member for member, for example Paused 2 into Paused 2.
    /// </summary>
    public enum RunMode
    {
        PreRun = 0,
        Running = 1,
        Paused = 2,
        Stopped = 3,
    }

    /// <summary>
    /// No values are written, so they count up from 0: Initialized 0, EndReplication 1, Completed
    /// 2.
    /// </summary>
    public enum RunReplication
    {
        Initialized = 0,
        EndReplication,
        Completed
    }

    /// <summary>
    /// The attribute value is delivered as an int, together with an entityType code.
    /// </summary>
    public delegate void SetAttributeEventHandler([In] int entity, [In] int attribute, [In] int value, [In] int entityType);
    /// <summary>
    /// The transporter velocity is identified by transporter and unit, while the conveyor version
    /// below needs only the conveyor id.
    /// </summary>
    public delegate void SetTranporterVelocityEventHandler([In] int transporter, [In] int unit, [In] double velocity);
    public delegate void SetVelocityEventHandler([In] int conveyor, [In] double velocity);
    /// <summary>
    /// Decimal and hex literals are mixed, but the values run without gaps from 0 to 75. For
    /// example, ROUTE is 15, REQUEST is 0x10 = 16 and FREE is 20 after ACTIVATE 0x13 = 19. A new
    /// member needs a value not yet taken, or Enum.ToString may report either name for it.
    /// </summary>
    public enum SimanBlockType
    {
        None = 0,
        INSERT_BLK_TYPE = 1,
        MATCH_BLK_TYPE = 2,
        QPICK_BLK_TYPE = 3,
        PICKQ_BLK_TYPE = 4,
        SELECT_BLK_TYPE = 5,
        QUEUE_BLK_TYPE = 6,
        DELAY_BLK_TYPE = 7,
        WAIT_BLK_TYPE = 8,
        CREATE_BLK_TYPE = 9,
        ASSIGN_BLK_TYPE = 10,
        SEIZE_BLK_TYPE = 11,
        RELEASE_BLK_TYPE = 12,
        ALTER_BLK_TYPE = 13,
        PREEMPT_BLK_TYPE = 14,
        ROUTE_BLK_TYPE = 15,
        REQUEST_BLK_TYPE = 0x10,
        TRANSPORT_BLK_TYPE = 0x11,
        HALT_BLK_TYPE = 0x12,
        ACTIVATE_BLK_TYPE = 0x13,
        FREE_BLK_TYPE = 20,
        ACCESS_BLK_TYPE = 0x15,
        CONVEY_BLK_TYPE = 0x16,
        EXIT_BLK_TYPE = 0x17,
        STOP_BLK_TYPE = 0x18,
        START_BLK_TYPE = 0x19,
        STATION_BLK_TYPE = 0x1a,
        BRANCH_BLK_TYPE = 0x1b,
        REMOVE_BLK_TYPE = 0x1c,
        COPY_BLK_TYPE = 0x1d,
        SEARCH_BLK_TYPE = 30,
        SCAN_BLK_TYPE = 0x1f,
        DETECT_BLK_TYPE = 0x20,
        SIGNAL_BLK_TYPE = 0x21,
        COMBINE_BLK_TYPE = 0x22,
        GROUP_BLK_TYPE = 0x23,
        SPLIT_BLK_TYPE = 0x24,
        EVENT_BLK_TYPE = 0x25,
        TALLY_BLK_TYPE = 0x26,
        COUNT_BLK_TYPE = 0x27,
        FINDJ_BLK_TYPE = 40,
        ALLOCATE_BLK_TYPE = 0x29,
        MOVE_BLK_TYPE = 0x2a,
        DUPLICATE_BLK_TYPE = 0x2b,
        READ_BLK_TYPE = 0x2c,
        WRITE_BLK_TYPE = 0x2d,
        SYNONYMS_BLK_TYPE = 0x2e,
        INCLUDE_BLK_TYPE = 0x2f,
        PICKUP_BLK_TYPE = 0x30,
        DROPOFF_BLK_TYPE = 0x31,
        CLOSE_BLK_TYPE = 50,
        CAPTURE_BLK_TYPE = 0x33,
        RELINQUISH_BLK_TYPE = 0x34,
        BEGIN_BLK_TYPE = 0x35,
        DISPOSE_BLK_TYPE = 0x36,
        BLOCK_BLK_TYPE = 0x37,
        UNBLOCK_BLK_TYPE = 0x38,
        PROCEED_BLK_TYPE = 0x39,
        __WORK_BLK_TYPE = 0x3a,
        __ENDWORK_BLK_TYPE = 0x3b,
        IF_BLK_TYPE = 60,
        ELSEIF_BLK_TYPE = 0x3d,
        ELSE_BLK_TYPE = 0x3e,
        ENDIF_BLK_TYPE = 0x3f,
        WHILE_BLK_TYPE = 0x40,
        ENDWHILE_BLK_TYPE = 0x41,
        STORE_BLK_TYPE = 0x42,
        UNSTORE_BLK_TYPE = 0x43,
        TRACE_BLK_TYPE = 0x44,
        ZAP_BLK_TYPE = 0x45,
        STACK_BLK_TYPE = 70,
        VBA_BLK_TYPE = 0x47,
        __MAKEORDER_BLK_TYPE = 0x48,
        __ADJUSTMATERIAL_BLK_TYPE = 0x49,
        FLOW_BLK_TYPE = 0x4a,
        ONCHANGE_BLK_TYPE = 0x4b
    }

    /// <summary>
    /// The values run without gaps from 0 to 152 and are passed as list ids. Names such as
    /// H_LISTS29 do not follow from their values: H_LISTS27 is 127 and H_LISTS29 is 128, so never
    /// derive a value from the digits in a name.
    /// </summary>
    public enum SimanObjectSpace : int
    {
        BeginList = 0,
        ProjectList = 1,
        DiscreteList = 2,
        ContinuousList = 3,
        IncludeList = 4,
        AttributesList = 5,
        FilesList = 6,
        ParametersList = 7,
        SchedulesList = 8,
        TablesList = 9,
        StaticsList = 10,
        StoragesList = 11,
        VariablesList = 12,
        SeedsList = 13,
        SynonymsList = 14,
        IntersectionsList = 15,
        QueuesList = 16,
        PicturesList = 17,
        RecipesList = 18,
        RankingsList = 19,
        FailuresList = 20,
        StatesetsList = 21,
        ResourcesList = 22,
        StationsList = 23,
        DistancesList = 24,
        LinksList = 25,
        NetworksList = 26,
        RedirectsList = 27,
        TransportersList = 28,
        SegmentsList = 29,
        ConveyorsList = 30,
        SequencesList = 31,
        CstatsList = 32,
        EventsList = 33,
        InitializeList = 34,
        RulesList = 35,
        CountersList = 36,
        TalliesList = 37,
        DstatsList = 38,
        FrequenciesList = 39,
        OutputsList = 40,
        ReplicateList = 41,
        ArrivalsList = 42,
        ExpressionsList = 43,
        SetsList = 44,
        DistributionsList = 45,
        TraceList = 46,
        BlockagesList = 47,
        NicknamesList = 48,
        LevelsList = 49,
        RatesList = 50,
        ReportsList = 51,
        ReportLinesList = 52,
        TasksList = 53,
        EquipmentList = 54,
        ControlList = 55,
        S_EXPRESSIONS5 = 56,
        S_EXPRESSIONS10 = 57,
        S_EXPRESSIONS15 = 58,
        S_EXPRESSIONS20 = 59,
        S_EXPRESSIONS25 = 60,
        S_EXPRESSIONS50 = 61,
        S_VARIABLES10 = 62,
        S_SEQUENCES3 = 63,
        S_SEQUENCES20 = 64,
        S_SEQUENCES40 = 65,
        S_RECIPES20 = 66,
        S_RECIPES50 = 67,
        S_ARRIVALS5 = 68,
        S_VARIABLESR2 = 69,
        S_EXPRESSIONSR2 = 70,
        S_EXPRESSIONSR7 = 71,
        S_EXPRESSIONSR4 = 72,
        S_EXPRESSIONSR3 = 73,
        S_VARIABLES50 = 74,
        S_VARIABLESR10 = 75,
        S_FREQUENCIES50 = 76,
        S_SETS50 = 77,
        S_LEVELS50 = 78,
        S_LEVELSR10 = 79,
        S_RATES50 = 80,
        S_RATESR10 = 81,
        S_REPORTLINES50 = 82,
        S_EXPRESSIONSR10 = 83,
        S_ARRIVALS50 = 84,
        S_SEQUENCES50 = 85,
        S_ATTRIBUTES50 = 86,
        S_ATTRIBUTESR10 = 87,
        S_PARAMETERS50 = 88,
        S_SCHEDULES50 = 89,
        S_TABLES50 = 90,
        S_STATESETS50 = 91,
        S_RESOURCES50 = 92,
        S_TRANSPORTERS50 = 93,
        F_DISTANCES = 94,
        F_LINKS = 95,
        F_SEGMENTS = 96,
        F_SETS = 97,
        H_EXPRESSIONS5 = 98,
        H_EXPRESSIONS10 = 99,
        H_EXPRESSIONS20 = 100,
        H_LISTS1 = 101,
        H_LISTS2 = 102,
        H_LISTS3 = 103,
        H_LISTS4 = 104,
        H_LISTS5 = 105,
        H_LISTS6 = 106,
        H_LISTS7 = 107,
        H_LISTS8 = 108,
        H_LISTS9 = 109,
        H_LISTS10 = 110,
        H_LISTS11 = 111,
        H_LISTS12 = 112,
        H_LISTS13 = 113,
        H_LISTS14 = 114,
        H_LISTS15 = 115,
        H_LISTS16 = 116,
        H_LISTS17 = 117,
        H_LISTS18 = 118,
        H_LISTS19 = 119,
        H_LISTS20 = 120,
        H_LISTS21 = 121,
        H_LISTS22 = 122,
        H_LISTS23 = 123,
        H_LISTS24 = 124,
        H_LISTS25 = 125,
        H_LISTS26 = 126,
        H_LISTS27 = 127,
        /// <summary>
        /// This follows H_LISTS27 directly, so value 128 carries the name H_LISTS29.
        /// </summary>
        H_LISTS29 = 128,
        H_LISTS30 = 129,
        HiddenList = 130,
        F_STATESETS = 131,
        S_SEQUENCES100 = 132,
        S_VARIABLES200 = 133,
        S_EXPRESSIONSR30 = 134,
        S_SEQUENCES250 = 135,
        /// <summary>
        /// EntitiesList is 136 and sits after the sized and hidden lists rather than among the
        /// object lists at the start.
        /// </summary>
        EntitiesList = 136,
        __MaterialsList = 137,
        ActivityAreasList = 138,
        __SelectionLogicList = 139,
        __ProcessPlansList = 140,
        __OperationParametersList = 141,
        __MaterialArrivalsList = 142,
        __ReorderPoliciesList = 143,
        __ManufacturingOrdersList = 144,
        __PhaseTimeTablesList = 145,
        __SegmentDataList = 146,
        __S_SEGMENTDATA3 = 147,
        TanksList = 148,
        SensorsList = 149,
        IOConnectionsList = 150,
        DstatsPeriodicList = 151,
        FrequenciesPeriodicList = 152
    }

    public delegate void StationEventHandler([In] int entity, [In] int station, [In] int transporter, [In] int unit);
    public delegate void StatusErrorEventHandler([In] int objId);
    /// <summary>
    /// A status update carries the object id, an untyped value, an index and the simulation time
    /// tnow as a double. The value's runtime type depends on the sender.
    /// </summary>
    public delegate void StatusEventHandler([In] int objId, [In] object value, [In] int index, [In] double tnow);
    /// <summary>
    /// The notification text arrives as a BSTR; nType and nInfo are plain ints.
    /// </summary>
    public delegate void StatusNotificationEventHandler([In] int nType, [In] int nInfo, [In, MarshalAs(UnmanagedType.BStr)] string sText);
    /// <summary>
    /// Unlike the block and list enums, these values have gaps: 4–9, 17–19, 26–29, 32–33, 46–49,
    /// 58–59 and 62–69 are unnamed. So casting an arbitrary int, such as 5, gives a value with no
    /// name; Enum.IsDefined can tell these apart.
    /// </summary>
    public enum StatusType
    {
        EventFire = 1,
        Open = 2,
        Save = 3,
        RunBegin = 10,
        RunBeginSimulation = 11,
        RunBeginReplication = 12,
        RunEndReplication = 13,
        RunEndSimulation = 14,
        RunEnd = 15,
        RunError = 0x10,
        Step = 20,
        Pause = 0x15,
        Resume = 0x16,
        FastForward = 0x17,
        Restart = 0x18,
        Break = 0x19,
        Keystroke = 30,
        Observation = 0x1f,
        Event = 0x22,
        Read = 0x23,
        Write = 0x24,
        Close = 0x25,
        ClearStats = 0x26,
        UserEq = 0x27,
        UserFn = 40,
        UserRule = 0x29,
        UserInteg = 0x2a,
        UserIntegInit = 0x2b,
        SimanError = 0x2c,
        ClearSystem = 0x2d,
        RTInit = 50,
        RTSend = 0x33,
        RTReceive = 0x34,
        RTTerm = 0x35,
        InitMaxTimeAdvance = 0x36,
        GetMaxTimeAdvance = 0x37,
        ReadVariant = 0x38,
        WriteVariant = 0x39,
        Move = 60,
        Resize = 0x3d,
        Changed = 70,
        RunSpeedChanged = 0x47,
    }
    /// <summary>
    /// Both the current time and the time step arrive as doubles.
    /// </summary>
    public delegate void TimeAdvanceEventHandler([In] double tnow, [In] double dtime);
    public enum TimeEngineState
    {
        PreRun = 0,
        Running = 1,
        Paused = 2,
        Stopped = 3,
    }

    /// <summary>
    /// A transfer gives the begin and end stations, duration, path, transporter and unit, block,
    /// direction and velocity in one call, so a receiver needs no further lookups to show the move.
    /// </summary>
    public delegate void TransferEventHandler([In] int entity, [In] int beginStation, [In] int endStation, [In] double duration, [In] int Path, [In] int transporter, [In] int unit, [In] int block, [In] int Direction, [In] double velocity);
    /// <summary>
    /// The transporter states are 0 to 2.
    /// </summary>
    public enum TransporterState
    {
        Idle = 0,
        Busy = 1,
        Inactive = 2,
    }

    public enum TransporterType
    {
        FreePath = 0,
        Guided = 1,
    }

    /// <summary>
    /// Takes the same link fields as InitGuidedEventHandler, with an action code and a velocity in
    /// place of State.
    /// </summary>
    public delegate void UpdateGuidedEventHandler([In] int entity, [In] int transporter, [In] int unit, [In] int linkInx, [In] int linkPos, [In] int linkDir, [In] int linkLen, [In] int action, [In] double velocity);

    /// <summary>
    /// The Guid on an enum only adds metadata for type-library export; it does not change the
    /// member values.
    /// </summary>
    [Guid("5E219B91-F1CA-4703-A3BA-669585AD2B02")]
    public enum smDataType
    {
        /// <summary>
        /// With no member at 0, default(smDataType) is an unnamed value; the same holds for
        /// smEventFilterOption, smFindType, smGoType and smLicenseType.
        /// </summary>
        smReal = 1,
        smString = 2
    }

    /// <summary>
    /// Implicit values: smAlwaysDisplay 0, smNeverDisplay 1, smPromptMe 2.
    /// </summary>
    [Guid("113E0DA3-6D8E-4557-8C27-AC3DDBE08A04")]
    public enum smDefaultReportDisplayOption
    {
        smAlwaysDisplay,
        smNeverDisplay,
        smPromptMe
    }

    [Guid("AC706038-BFD9-4187-97A2-4D76C3FCDFEB")]
    public enum smEventFilterOption
    {
        smModelTimeUpdate = 1,
        smSetEventMask = 2
    }

    [Guid("ACAE86FB-8F2C-48B2-937E-FA2D99837598")]
    public enum smExportType
    {
        smExportAll,
        smExportSelected
    }

    /// <summary>
    /// Members are listed out of value order, as 2, 3, 1; Enum.GetValues returns them sorted by
    /// value, so smFindTag comes first.
    /// </summary>
    [Guid("F6323F29-5500-4B13-93E5-555B1898075A")]
    public enum smFindType
    {
        smFindName = 2,
        smFindSpecial = 3,
        smFindTag = 1
    }

    /// <summary>
    /// Only 1 and 2 are defined, again declared in reverse order.
    /// </summary>
    [Guid("14A71BA2-7689-4DFC-B41E-4F8A92FC80DB")]
    public enum smGoType
    {
        smGoReturn = 2,
        smGoWait = 1
    }

    /// <summary>
    /// The values 1 to 9 are each used once but declared out of order; rely on the explicit
    /// numbers, not on the position of a member.
    /// </summary>
    [Guid("217D1895-E530-4BB0-80C0-5BF439EB2F55")]
    public enum smLicenseType
    {
        smLicenseAcademic = 9,
        smLicenseEducation = 5,
        smLicenseEvaluation = 1,
        smLicenseProfessional = 4,
        smLicenseRuntime = 8,
        smLicenseSiman = 7,
        smLicenseStandard = 3,
        smLicenseTemplateRunner = 6,
        smLicenseViewer = 2
    }

    /// <summary>
    /// Implicit values 0 to 2, with smModelsOpenExNormal as the default 0.
    /// </summary>
    [TypeLibType((short)0x10), Guid("D1198C4B-3D77-4D32-BA05-35327303C7A2")]
    public enum smModelsOpenExType
    {
        smModelsOpenExNormal,
        smModelsOpenExNoDocumentOpenEvent,
        smModelsOpenExRebuildVBAEnvironment
    }
    /// <summary>
    /// These five delegates use the (sender, args) pattern, unlike the int-only delegates above,
    /// which pass raw ids.
    /// </summary>
    public delegate void LoadedEventHandler(Object sender, LoadedEventArgs args);
    public delegate void ObjectChangedEventHandler(Object sender, ObjectChangeEventArgs args);
    public delegate void SmEventHandler(Object sender, SmEventArgs args);
    public delegate void RunEventHandler(Object sender, RunEventArgs args);
    public delegate void TimeEventHandler(Object sender, TimeEventArgs args);
    /// <summary>
    /// Explicit values: Route 0, Distance 1, Loose 2, Rigid 3.
    /// </summary>
    public enum PathType
    {
        Route = 0,
        Distance = 1,
        Loose = 2,
        Rigid = 3
    }
}
