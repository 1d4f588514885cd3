/*
 * Declares a COM import interface that lets managed code drive and inspect a running simulation
 * object. It holds no logic or state of its own. Each call is forwarded by the runtime callable
 * wrapper to the COM object that answers QueryInterface for the Guid below. Early-bound calls
 * reach that object by vtable slot in declaration order, while late-bound IDispatch callers use
 * the DispId values, so both have to match the server. Indexed COM properties appear as separate
 * get_ and set_ methods that share one DispId. Number arguments are passed on unchecked, and a
 * failing HRESULT surfaces as a managed exception.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Diagnostics;

namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// The Guid is the interface ID the runtime passes to QueryInterface when a COM object is cast
    /// to ISIMAN, so changing it makes that cast fail with an InvalidCastException. The TypeLibType
    /// flags only describe the interface as dual and dispatchable. With no InterfaceType attribute
    /// the runtime lays it out as a dual interface, so managed members map to vtable slots after
    /// the standard IUnknown and IDispatch ones, in the order they are declared here.
    /// </summary>
    [ComImport, 
        Guid("038FE2F6-21E7-11D0-BE8D-0020AF0F614B"), 
        TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual)]
    public interface ISIMAN
    {
        /// <summary>
        /// Read-only property returning an IArenaApp interface pointer wrapped in a runtime
        /// callable wrapper; the property and its getter carry the same DispId, which is the ID
        /// late-bound callers use to reach the getter.
        /// </summary>
        [DispId(0x60080000)]
        IArenaApp Application
        {
            // MarshalAs Interface makes the returned pointer arrive as a wrapper typed as
            // IArenaApp; whether the object really supports that interface is settled by
            // QueryInterface when it is used, not by this declaration.
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall),
                DispId(0x60080000)]
            get;
        }
        /// <summary>
        /// Parent is read the same way as Application but yields an IModel pointer; neither
        /// property has a setter, so assigning either one does not compile.
        /// </summary>
        [DispId(0x60080001)]
        IModel Parent
        {
            [return: MarshalAs(UnmanagedType.Interface)]
            [MethodImpl(MethodImplOptions.InternalCall),
                DispId(0x60080001)]
            get;
        }
        /// <summary>
        /// Scalar run values are read through get_ methods here and written through set_ methods
        /// just below, and each pair shares one DispId: for example, get_RunCurrentTime and
        /// set_RunCurrentTime both use 0x60080002, and IDispatch tells them apart by the
        /// property-get versus property-put invoke flag. The managed return value is the COM
        /// method's retval, and the HRESULT becomes an exception instead of being returned.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080002)]
        double get_RunCurrentTime();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080003)]
        double get_RunEndTime();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080004)]
        double get_RunMaximumReplications();
        /// <summary>
        /// Setters for the run values above: the single argument, named retval as it stands, is the
        /// value written. They return nothing, so a rejected value can only show up as an exception
        /// raised from the HRESULT.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080002)]
        void set_RunCurrentTime([In] double retval);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080003)]
        void set_RunEndTime([In] double retval);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080004)]
        void set_RunMaximumReplications([In] int retval);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080008)]
        int RunCurrentReplication();
        /// <summary>
        /// From here to get_EntityAttribute the getters read values picked by one or more int
        /// arguments. C# cannot declare properties with arguments other than indexers, so each
        /// indexed COM property becomes a get_ method, and its matching set_ method follows further
        /// down with the same DispId.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080009)]
        double get_ContinuousIntegrationTimeStep();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008000a)]
        double get_IndexVariable();
        /// <summary>
        /// The index is passed exactly as given and no bounds are checked on the managed side.
        /// Whether zero, negative or too-large indices are accepted is up to the COM object, and a
        /// rejection arrives as an exception.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008000b)]
        double get_XArrayValue([In] int index);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008000c)]
        double get_RateValue([In] int index);
        /// <summary>
        /// These getters lack the [In] marks seen above, but a by-value int is an in-parameter by
        /// default, so the marshaling is the same.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008000d)]
        double get_RatePreviousValue(int index);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008000e)]
        double get_LevelValue(int index);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008000f)]
        double get_LevelPreviousValue(int index);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080010)]
        double get_VariableArrayValue(int index);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080011)]
        double get_ConveyorVelocity(int conveyorNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080012)]
        double get_TransporterVelocity(int transporterNumber);
        /// <summary>
        /// get_CounterLimit returns an int rather than a double, and its setter further down takes
        /// an int value to match.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080013)]
        int get_CounterLimit(int counterNumber);
        /// <summary>
        /// Entity members identify an entity by an int entityLocation, the same int type that
        /// ActiveEntity and EntityCreate return; there is no managed wrapper object per entity,
        /// only the number.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080014)]
        int get_EntitySequenceIndexAttribute(int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080015)]
        int get_EntityStationAttribute(int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080016)]
        int get_EntitySequenceAttribute(int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080017)]
        int get_ResourceCapacity(int resourceNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080018)]
        int get_IntersectionNumber(int stationNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080019)]
        int get_ResourceState(int resourceNumber);
        /// <summary>
        /// Two-argument getters take a leading int (transporter, sequence set, parameter set, table
        /// or entity location) and a second argument within it. get_TableFunction is the one whose
        /// second argument is a double x value rather than an int.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008001a)]
        int get_TransporterUnitStatus(int transporterNumber, int unitNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008001b)]
        int get_SequenceStation(int sequenceSetNumber, int index);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008001c)]
        double get_ParameterValue(int parameterSetNumber, int parameterNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008001d)]
        double get_TransporterUnitVelocity(int transporterNumber, int unitNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008001e)]
        double get_TableFunction(int tableNumber, double xValue);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008001f)]
        double get_EntityAttribute(int entityLocation, int attributeNumber);
        /// <summary>
        /// Setters for the indexed values read above start here. Each one reuses its getter's
        /// DispId, so set_XArrayValue and get_XArrayValue both use 0x6008000b. Each takes the
        /// getter's arguments first and the new value last. Early-bound calls are resolved by
        /// vtable slot, so these setters must stay in this position even though their IDs match
        /// getters declared earlier.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x60080009)]
        void set_ContinuousIntegrationTimeStep([In] double value);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x6008000a)]
        void set_IndexVariable([In] double retval);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x6008000b)]
        void set_XArrayValue([In] int index, [In] double retval);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x6008000c)]
        void set_RateValue([In] int index, [In] double retval);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x6008000d)]
        void set_RatePreviousValue(int index, double retval);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x6008000e)]
        void set_LevelValue(int index, double retval);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x6008000f)]
        void set_LevelPreviousValue(int index, double retval);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x60080010)]
        void set_VariableArrayValue(int index, double retval);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x60080011)]
        void set_ConveyorVelocity(int conveyorNumber, double retval);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x60080012)]
        void set_TransporterVelocity(int transporterNumber, double retval);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x60080013)]
        void set_CounterLimit(int counterNumber, int retval);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x60080014)]
        void set_EntitySequenceIndexAttribute(int entityLocation, int retval);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x60080015)]
        void set_EntityStationAttribute(int entityLocation, int retval);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x60080016)]
        void set_EntitySequenceAttribute(int entityLocation, int retval);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x60080017)]
        void set_ResourceCapacity(int resourceNumber, int retval);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x60080018)]
        void set_IntersectionNumber(int stationNumber, int retval);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x60080019)]
        void set_ResourceState(int resourceNumber, int retval);
        /// <summary>
        /// Multi-index setters keep the getter's argument order, so set_TransporterUnitStatus(t, u,
        /// v) writes v to the same place that get_TransporterUnitStatus(t, u) reads.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x6008001a)]
        void set_TransporterUnitStatus(int transporterNumber, int unitNumber, int retval);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x6008001b)]
        void set_SequenceStation(int sequenceSetNumber, int index, int retval);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x6008001c)]
        void set_ParameterValue(int parameterSetNumber, int parameterNumber, double retval);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x6008001d)]
        void set_TransporterUnitVelocity(int transporterNumber, int unitNumber, double retval);
        /// <summary>
        /// set_TableFunction takes the double x value in the middle and the stored double last,
        /// mirroring get_TableFunction(tableNumber, xValue) with one extra trailing argument.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x6008001e)]
        void set_TableFunction(int tableNumber, double xValue, double retval);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x6008001f)]
        void set_EntityAttribute(int entityLocation, int attributeNumber, double retval);
        /// <summary>
        /// This block switches to plain COM methods, each with its own DispId. ActiveEntity takes
        /// no argument and returns an int of the kind the entityLocation parameters accept.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080037)]
        int ActiveEntity();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080038)]
        double FrequencyCategoryStandardPercent([In] int frequencyNumber,
                [In] int category);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080039)]
        double FrequencyCategoryRestrictedPercent([In] int p1, [In] int p2);
        /// <summary>
        /// sourceArray is marshaled as a VARIANT (UnmanagedType.Struct), so a managed array passed
        /// here travels as a SAFEARRAY inside that VARIANT. Its element type and length are not
        /// constrained by this declaration.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008003a)]
        void EntityAssignAttributes([In] int entityLocation,
                [In, MarshalAs(UnmanagedType.Struct)] object sourceArray);
        /// <summary>
        /// destArray is an out VARIANT filled by the COM object and converted by the marshaler. A
        /// SAFEARRAY arrives as a managed array, and the caller must cast the object before use.
        /// Any value held by the variable before the call is ignored, as with any C# out argument.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008003b)]
        void EntityCopyAttributes([In] int entityLocation,
                [Out, MarshalAs(UnmanagedType.Struct)] out object destArray);
        /// <summary>
        /// These parameterless calls run entirely inside the COM object and return nothing, so
        /// their effect can only be seen through later reads.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008003c)]
        void StatisticsClearAll();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008003d)]
        void WriteSummaryReport();
        /// <summary>
        /// The clear and cancel calls take the number or location of the single item to act on; a
        /// number outside the model's range is not screened here.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008003e)]
        void CalendarCancelEntity([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008003f)]
        void CounterClear([In] int counterNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080040)]
        void CStatClear([In] int cstatNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080041)]
        void DStatClear([In] int dstatNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080042)]
        void FrequencyClear([In] int frequencyNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080043)]
        void TallyClear([In] int tallyNumber);
        /// <summary>
        /// Counters take an int increment, while TallyRecordObservation further down takes a double
        /// value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080044)]
        void CounterRecordObservation([In] int counterNumber, [In] int increment);
        /// <summary>
        /// EntityCreate returns the new entity's location as an int, the same type that
        /// EntityDispose, EntitySendToStation and the other entity calls take as entityLocation.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080045)]
        int EntityCreate();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080046)]
        void EntityDispose([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080047)]
        void SignalSend([In] int signalNumber);
        /// <summary>
        /// In these four routing calls the entity location comes first and the station or queue
        /// number second.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080048)]
        void EntitySendToStation([In] int entityLocation, [In] int stationNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080049)]
        void EntityInsertIntoQueueByRank([In] int entityLocation, [In] int queueNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008004a)]
        void EntityInsertIntoQueue([In] int entityLocation, [In] int queueNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008004b)]
        void QueueRemoveEntity([In] int entityLocation, [In] int queueNumber);
        /// <summary>
        /// SignalSendLimited adds a count to SignalSend's signal number; numberToRelease is a plain
        /// int, so zero or negative values reach the COM object unchanged.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008004c)]
        void SignalSendLimited([In] int signalNumber, [In] int numberToRelease);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008004d)]
        void EntitySetPicture([In] int entityLocation, [In] int newPicture);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008004e)]
        void TallyRecordObservation([In] int tallyNumber, [In] double value);
        /// <summary>
        /// The send and schedule calls all take a double timeDelay. EntitySendToBlockNumber and
        /// EntityScheduleEvent put it last, while EntitySendToBlockLabel puts it second and the
        /// label last, so positional arguments cannot be moved between them.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008004f)]
        void EntitySendToBlockNumber([In] int entityLocation,
                [In] int blockNumber, [In] double timeDelay);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080050)]
        void EntityScheduleEvent([In] int entityLocation,
                [In] int eventNumber, [In] double timeDelay);
        /// <summary>
        /// blockLabel is marshaled as a BSTR: the marshaler allocates a copy for the call and frees
        /// it afterwards, and a null string is passed as a null BSTR.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080051)]
        void EntitySendToBlockLabel([In] int entityLocation, [In] double timeDelay,
                [In, MarshalAs(UnmanagedType.BStr)] string blockLabel);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080052)]
        void WriteStringToReportFile([In, MarshalAs(UnmanagedType.BStr)] string @string);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080053)]
        int EntitiesNumberOfActive();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080054)]
        int ErrorValue();
        /// <summary>
        /// The ...Maximum methods from here to VariableSymbolsMaximum each take no argument and
        /// return an int. This declaration creates no link between them and the number arguments of
        /// the indexed members, so any bound a caller draws from them is enforced only by the COM
        /// object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080055)]
        int RatesMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080056)]
        int LevelsMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080057)]
        int VariablesMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080058)]
        int XValuesMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080059)]
        int ArrivalsMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008005a)]
        int OutputStatisticsMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008005b)]
        int AttributeSymbolsMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008005c)]
        int AttributesMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008005d)]
        int BlockagesMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008005e)]
        int SIMANBlocksMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008005f)]
        int CountersMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080060)]
        int ConveyorsMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080061)]
        int CStatsMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080062)]
        int DistributionElementsMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080063)]
        int DStatsMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080064)]
        int ExpressionsMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080065)]
        int FailuresMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080066)]
        int FilesMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080067)]
        int FrequenciesMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080068)]
        int IntersectionsMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080069)]
        int LinksMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008006a)]
        int NetworksMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008006b)]
        int ParametersMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008006c)]
        int QueuesMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008006d)]
        int RecipesMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008006e)]
        int ResourcesMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008006f)]
        int ReportLinesMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080070)]
        int ReportsMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080071)]
        int RulesMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080072)]
        int SchedulesMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080073)]
        int SeedsMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080074)]
        int SequencesMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080075)]
        int SetsMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080076)]
        int StationsMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080077)]
        int StoragesMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080078)]
        int StatesetsMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080079)]
        int StaticsMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008007a)]
        int TablesMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008007b)]
        int TalliesMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008007c)]
        int TransportersMaximum();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008007d)]
        int VariableSymbolsMaximum(); 
        /// <summary>
        /// TraceLevel reads an int with no argument and, unlike the settable run values, has no
        /// set_ counterpart here.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008007e)]
        int TraceLevel();
        /// <summary>
        /// CalendarFirstEntity and CalendarNextEntity are shaped for a walk: the first takes no
        /// entity, and the next takes the location returned by the call before it. The value that
        /// ends the walk is decided by the COM object, not by this interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008007f)]
        int CalendarFirstEntity();
        /// <summary>
        /// ProgramFile returns a BSTR that the marshaler turns into a managed string and frees. A
        /// null BSTR becomes a null string, so callers should expect null as well as text.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080080)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ProgramFile();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080081)]
        int CalendarNextEntity([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080082)]
        int EntityEventNumber([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080083)]
        int StorageNumberOfEntities([In] int storageNumber);
        /// <summary>
        /// Queue traversal has the same shape in both directions. QueueFirstEntity and
        /// QueueLastEntity take the queue number, while QueuePreviousEntity and QueueNextEntity
        /// take only an entity location, with no queue number.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080084)]
        int QueueFirstEntity([In] int queueNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080085)]
        int QueueLastEntity([In] int queueNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080086)]
        int QueuePreviousEntity([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080087)]
        int QueueNextEntity([In] int entityLocation);
        /// <summary>
        /// GroupNumberOfEntities is keyed by an entity location, unlike QueueNumberOfEntities,
        /// which is keyed by a queue number.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080088)]
        int GroupNumberOfEntities([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080089)]
        int QueueNumberOfEntities([In] int queueNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008008a)]
        int ResourceNumberBusy([In] int resourceNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008008b)]
        int ResourceFailures([In] int resourceNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008008c)]
        int EntityNumber([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008008d)]
        int ParameterNumberOfValues([In] int parameterSetNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008008e)]
        int StationEntitiesTransferring([In] int stationNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008008f)]
        int CounterValue([In] int counterNumber);
        /// <summary>
        /// FrequencyNumberOfCategories returns an int count for a frequency number, while the
        /// category-level frequency members further down take a category int alongside that number.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080090)]
        int FrequencyNumberOfCategories([In] int frequencyNumber);
        /// <summary>
        /// From here to ConveyorLengthConveying, each query takes one int number and returns an
        /// int.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080091)]
        int LinkZoneLength([In] int linkNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080092)]
        int LinkType([In] int linkNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080093)]
        int IntersectionLength([In] int IntersectionNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080094)]
        int TransporterNumberOfUnits([In] int transporterNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080095)]
        int LinkNumberOfZones([In] int linkNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080096)]
        int LinkTravelDirection([In] int linkNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080097)]
        int LinkNumberOfOccupiedZones([In] int linkNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080098)]
        int TransporterNumberBusy([In] int transporterNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080099)]
        int IntersectionStatus([In] int IntersectionNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008009a)]
        int LinkBeginningIntersection([In] int linkNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008009b)]
        int LinkEndingIntersection([In] int linkNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008009c)]
        int BlockageQuantity([In] int blockageNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008009d)]
        int SetNumberOfMembers([In] int setNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008009e)]
        int ConveyorStatus([In] int conveyorNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008009f)]
        int ConveyorNumberConveyingCells([In] int conveyorNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800a0)]
        int ConveyorLength([In] int conveyorNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800a1)]
        int ConveyorNumberAccumulatedEntities([In] int conveyorNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800a2)]
        int ConveyorNumberConveyingEntities([In] int conveyorNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800a3)]
        int ConveyorLengthConveying([In] int conveyorNumber);
        /// <summary>
        /// From here the single-number queries return double rather than int, so values such as
        /// TallyNumberOfObservations come back as floating point and need a cast to be used as
        /// counts.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800a4)]
        double EntityEventTime([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800a5)]
        double ConveyorLengthAccumulated([In] int conveyorNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800a6)]
        double ExpressionValue([In] int expressionNumber);
        /// <summary>
        /// Statistics accessors come in parallel families for CStat, DStat and Tally numbers.
        /// Average, maximum, minimum and standard deviation come first, then time period or
        /// observation count. Half width, batch size, batch count and last value follow further
        /// down. Each takes only the statistic's number, and what that number refers to is settled
        /// inside the COM object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800a7)]
        double CStatAverage([In] int cstatNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800a8)]
        double CStatMaximum([In] int cstatNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800a9)]
        double CStatMinimum([In] int cstatNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800aa)]
        double CStatStandardDeviation([In] int cstatNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800ab)]
        double CStatTimePeriod([In] int cstatNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800ac)]
        double DStatAverage([In] int dstatNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800ad)]
        double DStatMaximum([In] int dstatNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800ae)]
        double DStatMinimum([In] int dstatNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800af)]
        double DStatStandardDeviation([In] int dstatNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800b0)]
        double DStatTimePeriod([In] int dstatNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800b1)]
        double TallyAverage([In] int tallyNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800b2)]
        double TallyMaximum([In] int tallyNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800b3)]
        double TallyMinimum([In] int tallyNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800b4)]
        double TallyNumberOfObservations([In] int tallyNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800b5)]
        double TallyStandardDeviation([In] int tallyNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800b6)]
        double FrequencyTotalTime([In] int frequencyNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800b7)]
        double FrequencyRestrictedTime([In] int frequencyNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800b8)]
        double TransporterAcceleration([In] int transporterNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800b9)]
        double TransporterDeceleration([In] int transporterNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800ba)]
        double LinkTurningVelocityFactor([In] int transporterNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800bb)]
        double LinkVelocityFactor([In] int linkNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800bc)]
        double IntersectionVelocityFactor([In] int IntersectionNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800bd)]
        double TallyHalfWidth([In] int tallyNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800be)]
        double TallyBatchSize([In] int tallyNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800bf)]
        double TallyNumberOfBatches([In] int tallyNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800c0)]
        double TallyLastObservation([In] int tallyNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800c1)]
        double DStatHalfWidth([In] int dstatNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800c2)]
        double DStatBatchSize([In] int dstatNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800c3)]
        double DStatNumberOfBatches([In] int dstatNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800c4)]
        double DStatLastValue([In] int dstatNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800c5)]
        double CStatHalfWidth([In] int cstatNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800c6)]
        double CStatBatchSize([In] int cstatNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800c7)]
        double CStatNumberOfBatches([In] int cstatNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800c8)]
        double CStatLastValue([In] int cstatNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800c9)]
        double FrequencyLastValue([In] int frequencyNumber);
        /// <summary>
        /// The output statistic members each take one outputNumber and return a double. The four
        /// AcrossReplications variants differ from OutputStatisticValue only by DispId and name,
        /// not by signature.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800ca)]
        double OutputStatisticValue([In] int outputNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800cb)]
        double OutputMaximumAcrossReplications([In] int outputNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800cc)]
        double OutputMinimumAcrossReplications([In] int outputNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800cd)]
        double OutputAverageAcrossReplications([In] int outputNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800ce)]
        double OutputHalfWidthAcrossReplications([In] int outputNumber);
        /// <summary>
        /// Batch averages need both the statistic number and a batch number; the number of batches
        /// can be read first with the matching ...NumberOfBatches method above.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800cf)]
        double TallyBatchAverage([In] int tallyNumber, [In] int batchNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800d0)]
        double DStatBatchAverage([In] int dstatNumber, [In] int batchNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800d1)]
        double CStatBatchAverage([In] int cstatNumber, [In] int batchNumber);
        /// <summary>
        /// LinkZoneStatus takes the link number first and the zone number second and returns an
        /// int.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800d2)]
        int LinkZoneStatus([In] int linkNumber,[In] int zoneNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800d3)]
        int GroupedEntitySequenceIndex([In] int entityLocation, [In] int rank);
        /// <summary>
        /// Grouped-entity members take an entity location and a rank. GroupedEntityLocation returns
        /// another int location, so its result fits any entityLocation parameter.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800d4)]
        int GroupedEntityLocation([In] int representativeEntityLocation, [In] int entRank);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800d5)]
        int GroupedEntityStation([In] int entityLocation, [In] int rank);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800d6)]
        int GroupedEntitySequence([In] int entityLocation, [In] int rank);
        /// <summary>
        /// The queued-entity members here take the queue number first and the rank second.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800d7)]
        int QueuedEntitySequenceIndex([In] int queueNumber, [In] int rank);
        /// <summary>
        /// QueueEntityLocationAtRank reverses that order, taking rank first and queueNumber second.
        /// Since both are ints, passing them in its neighbours' order still compiles but addresses
        /// a different queue and rank.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800d8)]
        int QueueEntityLocationAtRank([In] int rank, [In] int queueNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800d9)]
        int QueuedEntityStation([In] int queueNumber, [In] int rank);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800da)]
        int QueuedEntitySequence([In] int queueNumber, [In] int rank);
        /// <summary>
        /// SetMember takes a set number and a set index, while SetMemberIndex takes a set number
        /// and a member number; both return ints.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800db)]
        int SetMember([In] int setNumber, [In] int setIndex);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800dc)]
        int SetMemberIndex([In] int setNumber,[In] int memberNumber);
        /// <summary>
        /// SequenceStationOffset takes an entity location and an int offset; how the offset is
        /// counted is defined by the COM object.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800dd)]
        int SequenceStationOffset([In] int entityLocation, [In] int offset);
        /// <summary>
        /// Transporter unit queries take the transporter number, then the unit number, the same
        /// order used by get_TransporterUnitStatus and its setter.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800de)]
        int TransporterUnitSizeType([In] int transporterNumber, [In] int unitNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800df)]
        int TransporterUnitDestinationLink([In] int transporterNumber, [In] int unitNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800e0)]
        int TransporterUnitDestinationIntersection([In] int transporterNumber, [In] int unitNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800e1)]
        int TransporterUnitDestinationZoneNumber([In] int transporterNumber, [In] int unitNumber);
        /// <summary>
        /// LinkConnectingBetweenIntersections takes the beginning intersection number before the
        /// ending one and returns an int.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800e2)]
        int LinkConnectingBetweenIntersections([In] int beginIntersectionNumber, [In] int endIntersectionNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800e3)]
        int TransporterLocation([In] int transporterNumber,[In] int unitNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800e4)]
        int TransporterLinkLocation([In] int transporterNumber,[In] int unitNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800e5)]
        int TransporterUnitZoneLocation([In] int transporterNumber, [In] int unitNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800e6)]
        int TransporterUnitSize([In] int transporterNumber,[In] int unitNumber);
        /// <summary>
        /// These sums return a double. Their first argument is an entity location for the grouped
        /// form and a queue number for the queued form.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800e7)]
        double GroupedEntityAttributesSum([In] int entityLocation,[In] int attributeNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800e8)]
        double QueuedEntityAttributesSum([In] int queueNumber,[In] int attributeNumber);
        /// <summary>
        /// Frequency category members take the frequency number, then the category;
        /// FrequencyCategoryLimit later adds a third int named whichLimit.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800e9)]
        double FrequencyCategoryAverage([In] int frequencyNumber,[In] int category);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800ea)]
        double FrequencyCategoryCount([In] int frequencyNumber,[In] int category);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800eb)]
        double FrequencyTimeInCategory([In] int frequencyNumber, [In] int category);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800ec)]
        double TransporterUnitZoneArrivalTime([In] int transporterNumber, [In] int unitNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800ed)]
        double TransporterUnitTimeWaitingInZone([In] int transporterNumber, [In] int unitNumber);
        /// <summary>
        /// ConveyorEntityLocation is keyed by a conveyor number and an entity location and returns
        /// a double, unlike the int locations returned elsewhere.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800ee)]
        double ConveyorEntityLocation([In] int conveyorNumber, [In] int entityLocation);
        /// <summary>
        /// The formula text travels as a BSTR, and the only result is a double, so this signature
        /// has no way to hand back a non-numeric value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800ef)]
        double StringEvaluateFormula([In, MarshalAs(UnmanagedType.BStr)] string formulaString);
        /// <summary>
        /// The third argument is named p3 as it stands and is passed as a plain int.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800f0)]
        int EntityDistanceToTransporter([In] int transporterNumber, [In] int stationNumber, [In] int p3);
        /// <summary>
        /// The distance queries take a set or network number, then a start and an end, and return
        /// ints.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800f1)]
        int DistanceSetValue([In] int distanceSetNumber, [In] int startStationNumber, [In] int endStationNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800f2)]
        int NetworkDistance([In] int networkNumber, [In] int beginIntersectionNumber, [In] int endIntersectionNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800f3)]
        int NetworkNextTravelIntersection([In] int networkNumber, [In] int beginIntersectionNumber, [In] int destinationIntersectionNumber);    
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800f4)]
        int SegmentLength([In] int segmentSet, [In] int startStation, [In] int endStation);
        /// <summary>
        /// index1 and index2 are optional with a default of 0, so SymbolNumber(name) is sent as
        /// SymbolNumber(name, 0, 0). The symbol string travels as a BSTR, and the result comes back
        /// as an int.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800f5)]
        int SymbolNumber([In, MarshalAs(UnmanagedType.BStr)] string symbolString, [In, Optional, DefaultParameterValue(0)] int index1, [In, Optional, DefaultParameterValue(0)] int index2);
        /// <summary>
        /// Unlike SymbolNumber's, the two index ints on AttributeValue, ExpressionValueWithIndices
        /// and VariableValue are not optional, so callers must pass both.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800f6)]
        double AttributeValue([In] int entityLocation, [In] int attributeNumber, [In] int index1, [In] int index2);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800f7)]
        double ExpressionValueWithIndices([In] int expressionInstanceNumber, [In] int index1, [In] int index2);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800f8)]
        double VariableValue([In] int variableNumber, [In] int index1, [In] int index2);
        /// <summary>
        /// Both attribute readers take three ints: the owner (an entity location or a queue
        /// number), then the rank, then the attribute number.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800f9)]
        double GroupedEntityAttribute([In] int entityLocation, [In] int rank, [In] int attributeNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800fa)]
        double QueuedEntityAttribute([In] int queueNumber, [In] int rank, [In] int attributeNumber);
        /// <summary>
        /// FrequencyCategoryLimit takes the frequency number and category like its neighbours, plus
        /// a third int, whichLimit, passed through unchanged.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800fb)]
        double FrequencyCategoryLimit([In] int frequencyNumber, [In] int category, [In] int whichLimit);
        /// <summary>
        /// ConstructString takes an smSimanConstructType value plus two ints named p2 and p3 as
        /// they stand, and returns a BSTR converted to a managed string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800fc)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ConstructString([In] smSimanConstructType p1, [In] int p2, [In] int p3);
        /// <summary>
        /// The ...PS sampling methods take a parameter set number and a random stream number and
        /// return one double. They carry no distribution values of their own, only the set number.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800fd)]
        double SampleContinuousEmpiricalPS([In] int parameterSet, [In] int randomStream);
        /// <summary>
        /// SampleRandomPS is the one PS method here that takes only a random stream and no
        /// parameter set.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800fe)]
        double SampleRandomPS([In] int randomStream);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x600800ff)]
        double SampleBetaPS([In] int parameterSet, [In] int randomStream);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080100)]
        double SampleDiscreteEmpiricalPS([In] int parameterSet, [In] int randomStream);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080101)]
        double SampleErlangPS([In] int parameterSet, [In] int randomStream);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080102)]
        double SampleExponentialPS([In] int parameterSet, [In] int randomStream);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080103)]
        double SampleGammaPS([In] int parameterSet, [In] int randomStream);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080104)]
        double SamplePoissonPS([In] int parameterSet, [In] int randomStream);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080105)]
        double SampleJohnsonPS([In] int parameterSet, [In] int randomStream);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080106)]
        double SampleLognormalPS([In] int parameterSet, [In] int randomStream);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080107)]
        double SampleNormalPS([In] int parameterSet, [In] int randomStream);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080108)]
        double SampleTriangularPS([In] int parameterSet, [In] int randomStream);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080109)]
        double SampleUniformPS([In] int parameterSet, [In] int randomStream);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008010a)]
        double SampleWeibullPS([In] int parameterSet, [In] int randomStream);
        /// <summary>
        /// The direct sampling methods pass their distribution values as arguments, either doubles
        /// or, for the empirical ones, a VARIANT array plus a count, and each puts randomStream
        /// last.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008010b)]
        double SampleExponential([In] double mean, [In] int randomStream);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008010c)]
        double SamplePoisson([In] double mean, [In] int randomStream);
        /// <summary>
        /// The value array travels as a VARIANT, so a managed double[] becomes a SAFEARRAY.
        /// numberOfValues is sent separately, and nothing here checks that it matches the array's
        /// length.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008010d)]
        double SampleContinuousEmpirical([In, MarshalAs(UnmanagedType.Struct)] object arrayOfValues, [In] int numberOfValues, [In] int randomStream);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008010e)]
        double SampleDiscreteEmpirical([In, MarshalAs(UnmanagedType.Struct)] object arrayOfValues, [In] int numberOfValues, [In] int randomStream);
        /// <summary>
        /// SampleErlang is the only direct sampler with an int shape argument, k, placed between
        /// the double mean and the random stream.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008010f)]
        double SampleErlang([In] double mean, [In] int k, [In] int randomStream);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080110)]
        double SampleBeta([In] double alpha1, [In] double alpha2, [In] int randomStream);
        /// <summary>
        /// SampleGamma and SampleWeibull take beta before alpha, while SampleBeta takes alpha1 then
        /// alpha2. Positional calls must follow each declaration exactly.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080111)]
        double SampleGamma([In] double beta, [In] double alpha, [In] int randomStream);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080112)]
        double SampleLognormal([In] double mean, [In] double standardDeviation, [In] int randomStream);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080113)]
        double SampleUniform([In] double minimum, [In] double maximum, [In] int randomStream);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080114)]
        double SampleWeibull([In] double beta, [In] double alpha, [In] int randomStream);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080115)]
        double SampleNormal([In] double mean, [In] double standardDeviation, [In] int randomStream);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080116)]
        double SampleTriangular([In] double minimum, [In] double mode, [In] double maximum, [In] int randomStream);
        /// <summary>
        /// The fourth double is named p4 as it stands, and randomStream still comes last.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080117)]
        double SampleJohnson([In] double gamma, [In] double delta, [In] double lambda, [In] double p4, [In] int randomStream);
        /// <summary>
        /// The initial-value setters have no getters in this interface, and their DispIds differ
        /// from those of the current-value setters such as set_VariableArrayValue, so the two kinds
        /// of write reach different COM members.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x60080118)]
        void set_InitialVariableArrayValue(int index, double retval);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x60080119)]
        void set_InitialResourceCapacity(int resourceNumber, int retval);
        /// <summary>
        /// The replication flags are bool pairs in which the setter and getter share a DispId, for
        /// example 0x6008011a for InitializeStatisticsBetweenReplications. bool crosses COM as
        /// VARIANT_BOOL, so true arrives on the other side as -1.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x6008011a)]
        void set_InitializeStatisticsBetweenReplications([In] bool retval);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008011a)]
        bool get_InitializeStatisticsBetweenReplications();
        /// <summary>
        /// FRestricted marks this pair as restricted in the type library, which hides it from macro
        /// and scripting callers; managed early-bound calls through this interface are unaffected.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), 
            DispId(0x6008011c), TypeLibFunc(TypeLibFuncFlags.FRestricted)]
        void set_ClearSystemBetweenReplications([In] bool retval);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008011c), TypeLibFunc(TypeLibFuncFlags.FRestricted)]
        bool get_ClearSystemBetweenReplications();
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x6008011e)]
        void set_InitializeSystemBetweenReplications([In] bool retval);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008011e)]
        bool get_InitializeSystemBetweenReplications();
        /// <summary>
        /// VariableInformation returns eleven values through out parameters: three strings
        /// marshaled from BSTRs and eight ints. The call itself returns nothing, so every result
        /// must be read from the out arguments, and the strings are null if the COM object hands
        /// back null BSTRs.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080120), TypeLibFunc(TypeLibFuncFlags.FRestricted)]
        void VariableInformation([In] int variableNumber, 
            [Out, MarshalAs(UnmanagedType.BStr)] out string Name, 
            [Out, MarshalAs(UnmanagedType.BStr)] out string categoryName, 
            [Out, MarshalAs(UnmanagedType.BStr)] out string responseCategoryName, 
            out int clearOption, out int startingVariableIndex, 
            out int endingVariableIndex, out int numDimensions, 
            out int firstLowerLimit, out int firstUpperLimit, 
            out int secondLowerLimit, out int secondUpperLimit);
        /// <summary>
        /// The resource cost readers take a resource number and return a double.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080121)]
        double ResourceBusyCost([In] int resourceNumber);
        /// <summary>
        /// ResourceIdleCost and ResourceUsageCost carry 0x60080187 and 0x60080188 but sit between
        /// 0x60080121 and 0x60080122. Early-bound calls use declaration position, so moving them
        /// beside their numeric neighbours would shift the vtable slot of each later member.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080187)]
        double ResourceIdleCost([In] int resourceNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080188)]
        double ResourceUsageCost([In] int resourceNumber);
        /// <summary>
        /// These conversions take a duration as a double and return a double. Going by their names,
        /// with a base unit of minutes HoursToBaseTime(2) would give 120.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080122)]
        double SecondsToBaseTime([In] double timeDurationInSeconds);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080123)]
        double MinutesToBaseTime([In] double timeDurationInMinutes);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080124)]
        double HoursToBaseTime([In] double timeDurationInHours);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080125)]
        double DaysToBaseTime([In] double timeDurationInDays);
        /// <summary>
        /// ScheduleCurrentValue and ResourceTotalQuantitySeized return doubles, while GroupType
        /// below returns an int for an entity location.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080126)]
        double ScheduleCurrentValue([In] int scheduleNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080127)]
        double ResourceTotalQuantitySeized([In] int resourceNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080128)]
        int GroupType([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080129)]
        double ResourceInstantaneousUtilization([In] int resourceNumber);
        /// <summary>
        /// These per-entity readers each take an entity location; EntitySerialNumber is the one
        /// that returns an int, and the rest return doubles.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008012a)]
        double EntityCreationTime([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008012b)]
        int EntitySerialNumber([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008012c)]
        double EntityNonValueAddedCost([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008012d)]
        double EntityNonValueAddedTime([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008012e)]
        double EntityOtherCost([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008012f)]
        double EntityOtherTime([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080130)]
        double EntityStartTime([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080131)]
        double EntityTransferCost([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080132)]
        double EntityTransferTime([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080133)]
        double EntityValueAddedCost([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080134)]
        double EntityValueAddedTime([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080135)]
        double EntityWaitCost([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080136)]
        double EntityWaitTime([In] int entityLocation);
        /// <summary>
        /// The ...Difference variants match the eleven readers above from EntityNonValueAddedCost
        /// to EntityWaitTime one for one, with the same entity location argument and a double
        /// result.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080137)]
        double EntityNonValueAddedCostDifference([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080138)]
        double EntityNonValueAddedTimeDifference([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080139)]
        double EntityOtherCostDifference([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008013a)]
        double EntityOtherTimeDifference([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008013b)]
        double EntityStartTimeDifference([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008013c)]
        double EntityTransferCostDifference([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008013d)]
        double EntityTransferTimeDifference([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008013e)]
        double EntityValueAddedCostDifference([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008013f)]
        double EntityValueAddedTimeDifference([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080140)]
        double EntityWaitCostDifference([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080141)]
        double EntityWaitTimeDifference([In] int entityLocation);
        /// <summary>
        /// EntityCurrentStation and EntityPlannedStation take an entity location and return an int.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080142)]
        int EntityCurrentStation([In] int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080143)]
        int EntityPlannedStation([In] int entityLocation);
        /// <summary>
        /// The initial entity values are keyed by entityType, not by entity location, and
        /// InitialEntityPicture is the one that returns an int among doubles.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080144)]
        double InitialEntityHoldCostRate([In] int entityType);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080145)]
        double InitialEntityNonValueAddedCost([In] int entityType);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080146)]
        double InitialEntityOtherCost([In] int entityType);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080147)]
        int InitialEntityPicture([In] int entityType);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080148)]
        double InitialEntityTransferCost([In] int entityType);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080149)]
        double InitialEntityValueAddedCost([In] int entityType);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008014a)]
        double InitialEntityWaitCost([In] int entityType);
        /// <summary>
        /// The model-wide cost totals take no arguments and return doubles.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008014b)]
        double EntitiesValueAddedCost();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008014c)]
        double EntitiesNonValueAddedCost();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008014d)]
        double EntitiesWaitCost();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008014e)]
        double EntitiesTransferCost();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008014f)]
        double EntitiesOtherCost();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080150)]
        double EntitiesTotalCost();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080151)]
        double ResourcesUsageCost();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080152)]
        double ResourcesBusyCost();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080153)]
        double ResourcesIdleCost();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080154)]
        double ResourcesTotalCost();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080155)]
        double SystemTotalCost();
        /// <summary>
        /// EntitiesNumberRecorded returns an int, while TimeSinceLastClear returns a double.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080156)]
        int EntitiesNumberRecorded();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080157)]
        double TimeSinceLastClear();
        /// <summary>
        /// The per-type entity counts take an entityType number and return ints.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080158)]
        int EntitiesNumberInOfType([In] int entityType);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080159)]
        int EntitiesNumberOutOfType([In] int entityType);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008015a)]
        int EntitiesNumberOfActiveOfType([In] int entityType);
        /// <summary>
        /// The station and then area totals follow one pattern: value added, non-value added, wait,
        /// transfer, other and total, first for time and then for cost. Each is keyed by one int
        /// and returns a double.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008015b)]
        double StationValueAddedTime([In] int stationNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008015c)]
        double StationNonValueAddedTime([In] int stationNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008015d)]
        double StationWaitTime([In] int stationNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008015e)]
        double StationTransferTime([In] int stationNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008015f)]
        double StationOtherTime([In] int stationNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080160)]
        double StationTotalTime([In] int stationNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080161)]
        double StationValueAddedCost([In] int stationNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080162)]
        double StationNonValueAddedCost([In] int stationNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080163)]
        double StationWaitCost([In] int stationNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080164)]
        double StationTransferCost([In] int stationNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080165)]
        double StationOtherCost([In] int stationNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080166)]
        double StationTotalCost([In] int stationNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080167)]
        double AreaValueAddedTime([In] int areaNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080168)]
        double AreaNonValueAddedTime([In] int areaNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080169)]
        double AreaWaitTime([In] int areaNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008016a)]
        double AreaTransferTime([In] int areaNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008016b)]
        double AreaOtherTime([In] int areaNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008016c)]
        double AreaTotalTime([In] int areaNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008016d)]
        double AreaValueAddedCost([In] int areaNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008016e)]
        double AreaNonValueAddedCost([In] int areaNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008016f)]
        double AreaWaitCost([In] int areaNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080170)]
        double AreaTransferCost([In] int areaNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080171)]
        double AreaOtherCost([In] int areaNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080172)]
        double AreaTotalCost([In] int areaNumber);
        /// <summary>
        /// The three parameterless order counts take no type, while the OfType variants take an
        /// entityType; all return ints.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080173)]
        int MfgOrdersNumberReleased();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080174)]
        int MfgOrdersNumberGoodCompleted();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080175)]
        int MfgOrdersNumberBadCompleted();
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080176)]
        int MfgOrdersNumberReleasedOfType([In] int entityType);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080177)]
        int MfgOrdersNumberGoodCompletedOfType([In] int entityType);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080178)]
        int MfgOrdersNumberBadCompletedOfType([In] int entityType);
        /// <summary>
        /// OperationParameterValue takes the parameter number first and the entity location second,
        /// the reverse of the entity-first members above.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080179)]
        double OperationParameterValue([In] int opParameterNumber, [In] int entityLocation);
        /// <summary>
        /// The calendar breakdown methods turn a double elapsed time into one int field each, from
        /// year through week. CalendarDateToBaseTime goes the other way, turning year, month and
        /// day ints into a double.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008017a)]
        int CalendarYear([In] double elapsedTimeValue);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008017b)]
        int CalendarMonth([In] double elapsedTimeValue);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008017c)]
        int CalendarDayOfYear([In] double elapsedTimeValue);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008017d)]
        int CalendarDayOfMonth([In] double elapsedTimeValue);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008017e)]
        int CalendarDayOfWeek([In] double elapsedTimeValue);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008017f)]
        int CalendarHour([In] double elapsedTimeValue);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080180)]
        int CalendarMinute([In] double elapsedTimeValue);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080181)]
        int CalendarSecond([In] double elapsedTimeValue);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080182)]
        int CalendarWeek([In] double elapsedTimeValue);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080183)]
        double CalendarDateToBaseTime([In] int year, [In] int month, [In] int day);
        /// <summary>
        /// The material quantities take a material number and return doubles.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080184)]
        double MaterialQuantityOnOrder([In] int materialNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080185)]
        double MaterialQuantityOnHand([In] int materialNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080186)]
        double MaterialQuantityRequiredForNotReleased([In] int materialNumber);
        /// <summary>
        /// MaterialQuantityRequiredForReleased carries 0x60080189 but is declared after 0x60080186
        /// and before 0x6008018a, so its vtable slot is fixed by this position rather than by its
        /// ID.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080189)]
        double MaterialQuantityRequiredForReleased([In] int materialNumber);
        /// <summary>
        /// The fractional capacity is a double get/set pair on 0x6008018a, separate from the int
        /// get_ResourceCapacity pair on 0x60080017.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008018a)]
        double get_ResourceCapacityFractional(int resourceNumber);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x6008018a)]
        void set_ResourceCapacityFractional(int resourceNumber, double retval);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008018b)]
        double ResourceNumberBusyFractional([In] int resourceNumber);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x6008018c)]
        void set_InitialResourceCapacityFractional(int resourceNumber, double retval);
        /// <summary>
        /// get_EntityType and set_EntityType share 0x6008018d, and get_EntityHoldCostRate and its
        /// setter share 0x6008018e; each setter adds the new value after the entity location.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008018d)]
        int get_EntityType(int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x6008018d)]
        void set_EntityType(int entityLocation, int retval);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008018e)]
        double get_EntityHoldCostRate(int entityLocation);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x6008018e)]
        void set_EntityHoldCostRate(int entityLocation, double retval);
        /// <summary>
        /// WaitTimeBetweenRealTimeChecks is a real C# property with both accessors on 0x6008018f,
        /// so callers use assignment syntax instead of get_ and set_ calls, and the getter takes
        /// the vtable slot before the setter.
        /// </summary>
        [DispId(0x6008018f)]
        int WaitTimeBetweenRealTimeChecks { [MethodImpl(MethodImplOptions.InternalCall),
                                                    DispId(0x6008018f)]
            get;
            // [param: In] applies to the setter's implicit value parameter; for a by-value int it
            // matches the default direction.
            [MethodImpl(MethodImplOptions.InternalCall),
                    DispId(0x6008018f)]
            [param: In]
            set; }
        /// <summary>
        /// Tank members take a tank number. Capacity and level have setters on the same IDs, while
        /// net rate and the added and removed quantities are read-only here.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080190)]
        double get_TankCapacity(int tankNumber);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x60080190)]
        void set_TankCapacity(int tankNumber, double retval);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080191)]
        double get_TankLevel(int tankNumber);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x60080191)]
        void set_TankLevel(int tankNumber, double retval);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080192)]
        double get_TankNetRate(int tankNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080193)]
        double get_TankQtyAdded(int tankNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080194)]
        double get_TankQtyRemoved(int tankNumber);
        /// <summary>
        /// Among the regulator members only the maximum rate has a setter; state and tank come back
        /// as ints, and rates and quantities as doubles.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080195)]
        double get_RegulatorMaxRate(int regulatorNumber);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x60080195)]
        void set_RegulatorMaxRate(int regulatorNumber, double retval);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080196)]
        int get_RegulatorState(int regulatorNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080197)]
        double get_RegulatorRate(int regulatorNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080198)]
        double get_RegulatorQtyAdded(int regulatorNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080199)]
        double get_RegulatorQtyRemoved(int regulatorNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008019a)]
        int get_RegulatorTank(int regulatorNumber);
        /// <summary>
        /// The sensor members are keyed by sensorID: location is a double, and state, tank and the
        /// covered flag are ints, so the covered flag is not a bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008019c)]
        double get_SensorLocation(int sensorID);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008019d)]
        int get_SensorState(int sensorID);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x6008019d)]
        void set_SensorState(int sensorID, int retval);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008019e)]
        int get_SensorTank(int sensorID);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008019f)]
        int get_SensorIsCovered(int sensorID);      
        /// <summary>
        /// get_FlowRate takes a source regulator number and then a destination regulator number,
        /// and returns a double.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080200)]
        double get_FlowRate(int numSrcReg, int numDestReg);
        /// <summary>
        /// Read-only string property whose getter is marked FRestricted, which hides it from macro
        /// callers in the type library; the BSTR result is converted to a managed string.
        /// </summary>
        [DispId(0x60080201)]
        string OptQuestInfo
        {
            [return: MarshalAs(UnmanagedType.BStr)]
            [MethodImpl(MethodImplOptions.InternalCall),
                TypeLibFunc(TypeLibFuncFlags.FRestricted), DispId(0x60080201)]
            get;
        }
        /// <summary>
        /// Returns a VARIANT_BOOL, converted to bool, for the given entity location.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080202)]
        bool get_EntityLocationIsValid(int entityLocation);
        /// <summary>
        /// set_SensorLocation uses the same 0x6008019c as get_SensorLocation but is declared much
        /// later. Early-bound calls go by slot, so it has to stay here, after
        /// get_EntityLocationIsValid.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall),
                DispId(0x6008019c)]
        void set_SensorLocation(int sensorID, double retval); 
        /// <summary>
        /// The variant-valued accessors return an object marshaled from a VARIANT, so the caller
        /// gets whatever managed type it held, such as a double, a string, or null for VT_EMPTY,
        /// and must check it before casting.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080203)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_VariableArrayValueAsVariant([In] int variableNumber);
        /// <summary>
        /// The setter sends the object as a VARIANT: a managed int becomes VT_I4 and a string
        /// becomes VT_BSTR, so the managed type chosen decides what the COM object receives, and
        /// nothing here converts it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x60080203)]
        void set_VariableArrayValueAsVariant([In] int variableNumber, [In,
                MarshalAs(UnmanagedType.Struct)] object value);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080204)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ExpressionValueAsVariant([In] int expressionNumber);
        /// <summary>
        /// VariableDataType and AttributeDataType return smDataType enum values rather than raw
        /// ints.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080205)]
        smDataType VariableDataType([In] int variableNumber);
        /// <summary>
        /// Writes an initial value as a VARIANT for the given index; this interface declares no
        /// getter for it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x60080206)]
        void set_InitialVariableArrayValueAsVariant([In] int index,
                [In, MarshalAs(UnmanagedType.Struct)] object value);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080207)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_EntityAttributeAsVariant([In] int entityLocation, [In] int attributeNumber);
        [MethodImpl(MethodImplOptions.InternalCall),
            DispId(0x60080207)]
        void set_EntityAttributeAsVariant([In] int entityLocation, [In] int attributeNumber, [In,
                MarshalAs(UnmanagedType.Struct)] object value); 
        /// <summary>
        /// The grouped and queued variant readers keep the argument order of their double
        /// counterparts above: owner, then rank, then attribute number.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080208)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GroupedEntityAttributeAsVariant([In] int entityLocation, [In] int rank, [In] int attributeNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080209)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object QueuedEntityAttributeAsVariant([In] int queueNumber, [In] int rank, [In] int attributeNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008020a)]
        smDataType AttributeDataType([In] int attributeNumber);
        /// <summary>
        /// Variable forcing is a set of three calls: VariableSetForce sends the forced value as a
        /// VARIANT, VariableRemoveForce takes only the number, and VariableIsForced reports the
        /// state as a bool.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008020b)]
        void VariableSetForce([In] int variableNumber, 
                [In, MarshalAs(UnmanagedType.Struct)] object forcedValue);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008020c)]
        void VariableRemoveForce([In] int variableNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008020d)]
        bool VariableIsForced([In] int variableNumber);
        /// <summary>
        /// Expression forcing has the same three-call shape as variable forcing, keyed by the
        /// expression number.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008020e)]
        void ExpressionSetForce([In] int expressionNumber, 
                [In, MarshalAs(UnmanagedType.Struct)] object forcedValue);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6008020f)]
        void ExpressionRemoveForce([In] int expressionNumber);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60080210)]
        bool ExpressionIsForced([In] int expressionNumber);
    }
}
