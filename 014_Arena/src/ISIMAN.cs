/*
 * Declares the managed view of a COM dual interface, ISIMAN, so .NET code can read and change a
 * running simulation model and call into it. The runtime maps each call on an object cast to this
 * interface onto a COM server object; no managed code runs here. Model elements such as entities,
 * queues, resources, counters, tallies, transporters, conveyors, tanks and sensors are addressed
 * by integer numbers. Members fall into property-style get_/set_ pairs that share a dispatch id,
 * read-only queries, actions that change the run, and random-sampling helpers. Query and traversal
 * calls return plain ints that callers pass back into other members.
 */
namespace Arena
{
    using System.Runtime.InteropServices;

    /// <summary>
    /// ComImport tells the runtime that a COM server supplies the implementation, and the Guid must
    /// equal that server's interface id or casting an object to ISIMAN fails. Because the interface
    /// is dual, early-bound calls go through the vtable, so each method's position in this
    /// declaration is its slot. Inserting, removing or reordering members shifts every later slot
    /// and sends calls to the wrong server function, even when the DispId is right. Add new members
    /// only at the end, and only if the server's interface defines them there.
    /// </summary>
    [ComImport, InterfaceType(ComInterfaceType.InterfaceIsDual), TypeLibType(TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FDual), Guid("038FE2F6-21E7-11D0-BE8D-0020AF0F614B")]
    public interface ISIMAN
    {
        /// <summary>
        /// Each get_/set_ name pair shares one DispId because, on the IDispatch side, the two are
        /// the get and put of a single indexed property. In the vtable they are still separate
        /// methods in separate slots, which is why the getters here and their setters further down
        /// can sit far apart. The getter returns double while the matching setter at the same
        /// DispId takes int; keep both signatures exactly as declared, because the marshaler builds
        /// the call frame from them.
        /// </summary>
        [DispId(0x60020004)]
        double get_RunMaximumReplications();
        [DispId(0x60020004)]
        void set_RunMaximumReplications([In] int retval);
        /// <summary>
        /// Without PreserveSig, the runtime treats each method's managed return value as the COM
        /// [out, retval] parameter. A failing HRESULT from the server becomes a thrown
        /// COMException. A call such as RunCurrentReplication therefore either returns an int or
        /// throws; it never returns an error code.
        /// </summary>
        [DispId(0x60020008)]
        int RunCurrentReplication();
        /// <summary>
        /// The getters from here down to get_EntityAttribute take their keys as leading int
        /// arguments and return the value. Their setters, declared later in the same order, take
        /// the same keys followed by the new value last. For example, reading rate 3 is
        /// get_RateValue(3), and writing 1.5 to it is set_RateValue(3, 1.5).
        /// </summary>
        [DispId(0x6002000a)]
        double get_IndexVariable();
        [DispId(0x6002000c)]
        double get_RateValue([In] int index);
        [DispId(0x6002000d)]
        double get_RatePreviousValue([In] int index);
        [DispId(0x6002000e)]
        double get_LevelValue([In] int index);
        [DispId(0x6002000f)]
        double get_LevelPreviousValue([In] int index);
        [DispId(0x60020010)]
        double get_VariableArrayValue([In] int index);
        [DispId(0x60020011)]
        double get_ConveyorVelocity([In] int conveyorNumber);
        [DispId(0x60020012)]
        double get_TransporterVelocity([In] int transporterNumber);
        [DispId(0x60020013)]
        int get_CounterLimit([In] int counterNumber);
        [DispId(0x60020014)]
        int get_EntitySequenceIndexAttribute([In] int entityLocation);
        [DispId(0x60020015)]
        int get_EntityStationAttribute([In] int entityLocation);
        [DispId(0x60020016)]
        int get_EntitySequenceAttribute([In] int entityLocation);
        [DispId(0x60020017)]
        int get_ResourceCapacity([In] int resourceNumber);
        [DispId(0x60020018)]
        int get_IntersectionNumber([In] int stationNumber);
        [DispId(0x60020019)]
        int get_ResourceState([In] int resourceNumber);
        /// <summary>
        /// Two-key accessors need both numbers: a transporter number selects the transporter and a
        /// unit number selects one unit of it. The same int pair appears in every TransporterUnit*
        /// member further down, so a caller usually loops units from a count such as
        /// TransporterNumberOfUnits.
        /// </summary>
        [DispId(0x6002001a)]
        int get_TransporterUnitStatus([In] int transporterNumber, [In] int unitNumber);
        [DispId(0x6002001b)]
        int get_SequenceStation([In] int sequenceSetNumber, [In] int index);
        [DispId(0x6002001c)]
        double get_ParameterValue([In] int parameterSetNumber, [In] int parameterNumber);
        [DispId(0x6002001d)]
        double get_TransporterUnitVelocity([In] int transporterNumber, [In] int unitNumber);
        /// <summary>
        /// Unlike the other keyed getters, the second key of get_TableFunction is a double xValue
        /// rather than an int. The setter therefore takes (tableNumber, xValue, retval), where
        /// retval is the value to store for that x.
        /// </summary>
        [DispId(0x6002001e)]
        double get_TableFunction([In] int tableNumber, [In] double xValue);
        [DispId(0x6002001f)]
        double get_EntityAttribute([In] int entityLocation, [In] int attributeNumber);
        /// <summary>
        /// Setters for the getters above start here, each reusing its getter's DispId. The final
        /// argument, named retval, is always the value being written, not a result; every setter
        /// here returns void. Types follow the getters except where noted, for example
        /// set_CounterLimit and set_ResourceState take int values.
        /// </summary>
        [DispId(0x6002000a)]
        void set_IndexVariable([In] int retval);
        [DispId(0x6002000c)]
        void set_RateValue([In] int index, [In] double retval);
        [DispId(0x6002000d)]
        void set_RatePreviousValue([In] int index, [In] double retval);
        [DispId(0x6002000e)]
        void set_LevelValue([In] int index, [In] double retval);
        [DispId(0x6002000f)]
        void set_LevelPreviousValue([In] int index, [In] double retval);
        [DispId(0x60020010)]
        void set_VariableArrayValue([In] int index, [In] double retval);
        [DispId(0x60020011)]
        void set_ConveyorVelocity([In] int conveyorNumber, [In] double retval);
        [DispId(0x60020012)]
        void set_TransporterVelocity([In] int transporterNumber, [In] double retval);
        [DispId(0x60020013)]
        void set_CounterLimit([In] int counterNumber, [In] int retval);
        [DispId(0x60020014)]
        void set_EntitySequenceIndexAttribute([In] int entityLocation, [In] int retval);
        [DispId(0x60020015)]
        void set_EntityStationAttribute([In] int entityLocation, [In] int retval);
        [DispId(0x60020016)]
        void set_EntitySequenceAttribute([In] int entityLocation, [In] int retval);
        [DispId(0x60020017)]
        void set_ResourceCapacity([In] int resourceNumber, [In] int retval);
        [DispId(0x60020018)]
        void set_IntersectionNumber([In] int stationNumber, [In] int retval);
        [DispId(0x60020019)]
        void set_ResourceState([In] int resourceNumber, [In] int retval);
        [DispId(0x6002001a)]
        void set_TransporterUnitStatus([In] int transporterNumber, [In] int unitNumber, [In] int retval);
        [DispId(0x6002001b)]
        void set_SequenceStation([In] int sequenceSetNumber, [In] int index, [In] int retval);
        [DispId(0x6002001c)]
        void set_ParameterValue([In] int parameterSetNumber, [In] int parameterNumber, [In] double retval);
        [DispId(0x6002001d)]
        void set_TransporterUnitVelocity([In] int transporterNumber, [In] int unitNumber, [In] double retval);
        [DispId(0x6002001e)]
        void set_TableFunction([In] int tableNumber, [In] double xValue, [In] double retval);
        [DispId(0x6002001f)]
        void set_EntityAttribute([In] int entityLocation, [In] int attributeNumber, [In] double retval);
        /// <summary>
        /// ActiveEntity takes no arguments and returns an int that can be used as the
        /// entityLocation for the entity-level members below.
        /// </summary>
        [DispId(0x60020037)]
        int ActiveEntity();
        [DispId(0x60020038)]
        double FrequencyCategoryStandardPercent([In] int frequencyNumber, [In] int category);
        /// <summary>
        /// FrequencyCategoryRestrictedPercent names its arguments p1 and p2, while its neighbor
        /// FrequencyCategoryStandardPercent takes (frequencyNumber, category). Both take two ints
        /// in the same positions.
        /// </summary>
        [DispId(0x60020039)]
        double FrequencyCategoryRestrictedPercent([In] int p1, [In] int p2);
        /// <summary>
        /// MarshalAs(UnmanagedType.Struct) on an object marshals it as a COM VARIANT, so the caller
        /// passes a boxed managed array for sourceArray and the marshaler converts it to a
        /// SAFEARRAY inside a VARIANT. EntityCopyAttributes runs the other way: the server fills a
        /// VARIANT and the out object receives the converted managed value, typically an array,
        /// after the call returns.
        /// </summary>
        [DispId(0x6002003a)]
        void EntityAssignAttributes([In] int entityLocation, [MarshalAs(UnmanagedType.Struct), In] object sourceArray);
        [DispId(0x6002003b)]
        void EntityCopyAttributes([In] int entityLocation, [MarshalAs(UnmanagedType.Struct)] out object destArray);
        /// <summary>
        /// These void members take no data back; their effect is only on the server's run state or
        /// report output. The per-element Clear methods that follow take the number of a single
        /// counter, continuous or discrete statistic, frequency or tally.
        /// </summary>
        [DispId(0x6002003c)]
        void StatisticsClearAll();
        [DispId(0x6002003d)]
        void WriteSummaryReport();
        [DispId(0x6002003e)]
        void CalendarCancelEntity([In] int entityLocation);
        [DispId(0x6002003f)]
        void CounterClear([In] int counterNumber);
        [DispId(0x60020040)]
        void CStatClear([In] int cstatNumber);
        [DispId(0x60020041)]
        void DStatClear([In] int dstatNumber);
        [DispId(0x60020042)]
        void FrequencyClear([In] int frequencyNumber);
        [DispId(0x60020043)]
        void TallyClear([In] int tallyNumber);
        /// <summary>
        /// Counter observations take an int increment while tally observations take a double value.
        /// Passing a fractional amount to CounterRecordObservation needs an explicit cast, which
        /// truncates: 2.7 becomes 2.
        /// </summary>
        [DispId(0x60020044)]
        void CounterRecordObservation([In] int counterNumber, [In] int increment);
        /// <summary>
        /// EntityCreate returns an int for the new entity, and EntityDispose takes one back. Most
        /// members below take that int as entityLocation, so a location obtained here is what a
        /// caller passes when assigning attributes, sending to stations, or queue insertion.
        /// </summary>
        [DispId(0x60020045)]
        int EntityCreate();
        [DispId(0x60020046)]
        void EntityDispose([In] int entityLocation);
        [DispId(0x60020047)]
        void SignalSend([In] int signalNumber);
        [DispId(0x60020048)]
        void EntitySendToStation([In] int entityLocation, [In] int stationNumber);
        /// <summary>
        /// Two queue-insert variants exist; the ByRank form and the plain form take identical
        /// (entityLocation, queueNumber) arguments, and QueueRemoveEntity takes the same pair in
        /// the same order.
        /// </summary>
        [DispId(0x60020049)]
        void EntityInsertIntoQueueByRank([In] int entityLocation, [In] int queueNumber);
        [DispId(0x6002004a)]
        void EntityInsertIntoQueue([In] int entityLocation, [In] int queueNumber);
        [DispId(0x6002004b)]
        void QueueRemoveEntity([In] int entityLocation, [In] int queueNumber);
        [DispId(0x6002004c)]
        void SignalSendLimited([In] int signalNumber, [In] int numberToRelease);
        [DispId(0x6002004d)]
        void EntitySetPicture([In] int entityLocation, [In] int newPicture);
        [DispId(0x6002004e)]
        void TallyRecordObservation([In] int tallyNumber, [In] double value);
        /// <summary>
        /// The two send-to-block methods order their arguments differently. The number form is
        /// (entityLocation, blockNumber, timeDelay), but the label form is (entityLocation,
        /// timeDelay, blockLabel). Swapping these by habit compiles only in some cases and
        /// otherwise fails, so check the order at each call.
        /// </summary>
        [DispId(0x6002004f)]
        void EntitySendToBlockNumber([In] int entityLocation, [In] int blockNumber, [In] double timeDelay);
        [DispId(0x60020050)]
        void EntityScheduleEvent([In] int entityLocation, [In] int eventNumber, [In] double timeDelay);
        [DispId(0x60020051)]
        void EntitySendToBlockLabel([In] int entityLocation, [In] double timeDelay, [MarshalAs(UnmanagedType.BStr), In] string blockLabel);
        /// <summary>
        /// The @ prefix lets the C# keyword string serve as a parameter name. BStr marshaling
        /// converts the managed string to a COM BSTR for the call; the same applies to every string
        /// parameter below.
        /// </summary>
        [DispId(0x60020052)]
        void WriteStringToReportFile([MarshalAs(UnmanagedType.BStr), In] string @string);
        /// <summary>
        /// The zero-argument int queries from here through VariableSymbolsMaximum each return one
        /// count or limit from the server. A caller can use a *Maximum value as the upper bound
        /// when looping over element numbers of that kind, for example from 1 to QueuesMaximum().
        /// </summary>
        [DispId(0x60020053)]
        int EntitiesNumberOfActive();
        [DispId(0x60020054)]
        int ErrorValue();
        [DispId(0x60020055)]
        int RatesMaximum();
        [DispId(0x60020056)]
        int LevelsMaximum();
        [DispId(0x60020057)]
        int VariablesMaximum();
        [DispId(0x60020058)]
        int XValuesMaximum();
        [DispId(0x60020059)]
        int ArrivalsMaximum();
        [DispId(0x6002005a)]
        int OutputStatisticsMaximum();
        [DispId(0x6002005b)]
        int AttributeSymbolsMaximum();
        [DispId(0x6002005c)]
        int AttributesMaximum();
        [DispId(0x6002005d)]
        int BlockagesMaximum();
        [DispId(0x6002005e)]
        int SIMANBlocksMaximum();
        [DispId(0x6002005f)]
        int CountersMaximum();
        [DispId(0x60020060)]
        int ConveyorsMaximum();
        [DispId(0x60020061)]
        int CStatsMaximum();
        [DispId(0x60020062)]
        int DistributionElementsMaximum();
        [DispId(0x60020063)]
        int DStatsMaximum();
        [DispId(0x60020064)]
        int ExpressionsMaximum();
        [DispId(0x60020065)]
        int FailuresMaximum();
        [DispId(0x60020066)]
        int FilesMaximum();
        [DispId(0x60020067)]
        int FrequenciesMaximum();
        [DispId(0x60020068)]
        int IntersectionsMaximum();
        [DispId(0x60020069)]
        int LinksMaximum();
        [DispId(0x6002006a)]
        int NetworksMaximum();
        [DispId(0x6002006b)]
        int ParametersMaximum();
        [DispId(0x6002006c)]
        int QueuesMaximum();
        [DispId(0x6002006d)]
        int RecipesMaximum();
        [DispId(0x6002006e)]
        int ResourcesMaximum();
        [DispId(0x6002006f)]
        int ReportLinesMaximum();
        [DispId(0x60020070)]
        int ReportsMaximum();
        [DispId(0x60020071)]
        int RulesMaximum();
        [DispId(0x60020072)]
        int SchedulesMaximum();
        [DispId(0x60020073)]
        int SeedsMaximum();
        [DispId(0x60020074)]
        int SequencesMaximum();
        [DispId(0x60020075)]
        int SetsMaximum();
        [DispId(0x60020076)]
        int StationsMaximum();
        [DispId(0x60020077)]
        int StoragesMaximum();
        [DispId(0x60020078)]
        int StatesetsMaximum();
        [DispId(0x60020079)]
        int StaticsMaximum();
        [DispId(0x6002007a)]
        int TablesMaximum();
        [DispId(0x6002007b)]
        int TalliesMaximum();
        [DispId(0x6002007c)]
        int TransportersMaximum();
        [DispId(0x6002007d)]
        int VariableSymbolsMaximum();
        [DispId(0x6002007e)]
        int TraceLevel();
        /// <summary>
        /// CalendarFirstEntity and CalendarNextEntity form a traversal: the first call gives an
        /// int, and each later call passes the previous result in to get the next one. The int that
        /// ends the walk is decided by the server, so loops should test what it returns rather than
        /// assume a count.
        /// </summary>
        [DispId(0x6002007f)]
        int CalendarFirstEntity();
        /// <summary>
        /// The return MarshalAs BStr makes the marshaler copy the server's BSTR into a managed
        /// string and free the BSTR. Callers get an ordinary string and do not release anything.
        /// </summary>
        [DispId(0x60020080)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ProgramFile();
        [DispId(0x60020081)]
        int CalendarNextEntity([In] int entityLocation);
        [DispId(0x60020082)]
        int EntityEventNumber([In] int entityLocation);
        [DispId(0x60020083)]
        int StorageNumberOfEntities([In] int storageNumber);
        /// <summary>
        /// Queue traversal pairs with the calendar walk above. QueueFirstEntity and QueueLastEntity
        /// start from a queue number, while QueuePreviousEntity and QueueNextEntity step from an
        /// entity location and take no queue number. QueueNumberOfEntities gives the count when a
        /// bounded loop is preferred.
        /// </summary>
        [DispId(0x60020084)]
        int QueueFirstEntity([In] int queueNumber);
        [DispId(0x60020085)]
        int QueueLastEntity([In] int queueNumber);
        [DispId(0x60020086)]
        int QueuePreviousEntity([In] int entityLocation);
        [DispId(0x60020087)]
        int QueueNextEntity([In] int entityLocation);
        [DispId(0x60020088)]
        int GroupNumberOfEntities([In] int entityLocation);
        [DispId(0x60020089)]
        int QueueNumberOfEntities([In] int queueNumber);
        [DispId(0x6002008a)]
        int ResourceNumberBusy([In] int resourceNumber);
        [DispId(0x6002008b)]
        int ResourceFailures([In] int resourceNumber);
        [DispId(0x6002008c)]
        int EntityNumber([In] int entityLocation);
        [DispId(0x6002008d)]
        int ParameterNumberOfValues([In] int parameterSetNumber);
        [DispId(0x6002008e)]
        int StationEntitiesTransferring([In] int stationNumber);
        [DispId(0x6002008f)]
        int CounterValue([In] int counterNumber);
        [DispId(0x60020090)]
        int FrequencyNumberOfCategories([In] int frequencyNumber);
        [DispId(0x60020091)]
        int LinkZoneLength([In] int linkNumber);
        [DispId(0x60020092)]
        int LinkType([In] int linkNumber);
        /// <summary>
        /// Three members here name their parameter IntersectionNumber with a capital I, the same
        /// text as the get_IntersectionNumber accessor. That is only a parameter name and does not
        /// change the call.
        /// </summary>
        [DispId(0x60020093)]
        int IntersectionLength([In] int IntersectionNumber);
        [DispId(0x60020094)]
        int TransporterNumberOfUnits([In] int transporterNumber);
        [DispId(0x60020095)]
        int LinkNumberOfZones([In] int linkNumber);
        [DispId(0x60020096)]
        int LinkTravelDirection([In] int linkNumber);
        [DispId(0x60020097)]
        int LinkNumberOfOccupiedZones([In] int linkNumber);
        [DispId(0x60020098)]
        int TransporterNumberBusy([In] int transporterNumber);
        [DispId(0x60020099)]
        int IntersectionStatus([In] int IntersectionNumber);
        [DispId(0x6002009a)]
        int LinkBeginningIntersection([In] int linkNumber);
        [DispId(0x6002009b)]
        int LinkEndingIntersection([In] int linkNumber);
        [DispId(0x6002009c)]
        int BlockageQuantity([In] int blockageNumber);
        [DispId(0x6002009d)]
        int SetNumberOfMembers([In] int setNumber);
        [DispId(0x6002009e)]
        int ConveyorStatus([In] int conveyorNumber);
        [DispId(0x6002009f)]
        int ConveyorNumberConveyingCells([In] int conveyorNumber);
        [DispId(0x600200a0)]
        int ConveyorLength([In] int conveyorNumber);
        [DispId(0x600200a1)]
        int ConveyorNumberAccumulatedEntities([In] int conveyorNumber);
        [DispId(0x600200a2)]
        int ConveyorNumberConveyingEntities([In] int conveyorNumber);
        [DispId(0x600200a3)]
        int ConveyorLengthConveying([In] int conveyorNumber);
        /// <summary>
        /// From here the per-element queries return double rather than int. The CStat, DStat and
        /// Tally families each offer average, maximum, minimum, standard deviation and related
        /// values for one statistic number. LinkTurningVelocityFactor takes a parameter named
        /// transporterNumber although it belongs to the Link group.
        /// </summary>
        [DispId(0x600200a4)]
        double EntityEventTime([In] int entityLocation);
        [DispId(0x600200a5)]
        double ConveyorLengthAccumulated([In] int conveyorNumber);
        [DispId(0x600200a6)]
        double ExpressionValue([In] int expressionNumber);
        [DispId(0x600200a7)]
        double CStatAverage([In] int cstatNumber);
        [DispId(0x600200a8)]
        double CStatMaximum([In] int cstatNumber);
        [DispId(0x600200a9)]
        double CStatMinimum([In] int cstatNumber);
        [DispId(0x600200aa)]
        double CStatStandardDeviation([In] int cstatNumber);
        [DispId(0x600200ab)]
        double CStatTimePeriod([In] int cstatNumber);
        [DispId(0x600200ac)]
        double DStatAverage([In] int dstatNumber);
        [DispId(0x600200ad)]
        double DStatMaximum([In] int dstatNumber);
        [DispId(0x600200ae)]
        double DStatMinimum([In] int dstatNumber);
        [DispId(0x600200af)]
        double DStatStandardDeviation([In] int dstatNumber);
        [DispId(0x600200b0)]
        double DStatTimePeriod([In] int dstatNumber);
        [DispId(0x600200b1)]
        double TallyAverage([In] int tallyNumber);
        [DispId(0x600200b2)]
        double TallyMaximum([In] int tallyNumber);
        [DispId(0x600200b3)]
        double TallyMinimum([In] int tallyNumber);
        [DispId(0x600200b4)]
        double TallyNumberOfObservations([In] int tallyNumber);
        [DispId(0x600200b5)]
        double TallyStandardDeviation([In] int tallyNumber);
        [DispId(0x600200b6)]
        double FrequencyTotalTime([In] int frequencyNumber);
        [DispId(0x600200b7)]
        double FrequencyRestrictedTime([In] int frequencyNumber);
        [DispId(0x600200b8)]
        double TransporterAcceleration([In] int transporterNumber);
        [DispId(0x600200b9)]
        double TransporterDeceleration([In] int transporterNumber);
        [DispId(0x600200ba)]
        double LinkTurningVelocityFactor([In] int transporterNumber);
        [DispId(0x600200bb)]
        double LinkVelocityFactor([In] int linkNumber);
        [DispId(0x600200bc)]
        double IntersectionVelocityFactor([In] int IntersectionNumber);
        [DispId(0x600200bd)]
        double TallyHalfWidth([In] int tallyNumber);
        [DispId(0x600200be)]
        double TallyBatchSize([In] int tallyNumber);
        [DispId(0x600200bf)]
        double TallyNumberOfBatches([In] int tallyNumber);
        [DispId(0x600200c0)]
        double TallyLastObservation([In] int tallyNumber);
        [DispId(0x600200c1)]
        double DStatHalfWidth([In] int dstatNumber);
        [DispId(0x600200c2)]
        double DStatBatchSize([In] int dstatNumber);
        [DispId(0x600200c3)]
        double DStatNumberOfBatches([In] int dstatNumber);
        [DispId(0x600200c4)]
        double DStatLastValue([In] int dstatNumber);
        [DispId(0x600200c5)]
        double CStatHalfWidth([In] int cstatNumber);
        [DispId(0x600200c6)]
        double CStatBatchSize([In] int cstatNumber);
        [DispId(0x600200c7)]
        double CStatNumberOfBatches([In] int cstatNumber);
        [DispId(0x600200c8)]
        double CStatLastValue([In] int cstatNumber);
        [DispId(0x600200c9)]
        double FrequencyLastValue([In] int frequencyNumber);
        /// <summary>
        /// OutputStatisticValue reads one output number, and the AcrossReplications members read
        /// the same output number aggregated over replications. Each takes only the output number.
        /// </summary>
        [DispId(0x600200ca)]
        double OutputStatisticValue([In] int outputNumber);
        [DispId(0x600200cb)]
        double OutputMaximumAcrossReplications([In] int outputNumber);
        [DispId(0x600200cc)]
        double OutputMinimumAcrossReplications([In] int outputNumber);
        [DispId(0x600200cd)]
        double OutputAverageAcrossReplications([In] int outputNumber);
        [DispId(0x600200ce)]
        double OutputHalfWidthAcrossReplications([In] int outputNumber);
        /// <summary>
        /// Batch averages take the statistic number first and then a batch number.
        /// TallyNumberOfBatches, DStatNumberOfBatches and CStatNumberOfBatches, above, return
        /// doubles, so a loop over batches needs a conversion to int first.
        /// </summary>
        [DispId(0x600200cf)]
        double TallyBatchAverage([In] int tallyNumber, [In] int batchNumber);
        [DispId(0x600200d0)]
        double DStatBatchAverage([In] int dstatNumber, [In] int batchNumber);
        [DispId(0x600200d1)]
        double CStatBatchAverage([In] int cstatNumber, [In] int batchNumber);
        [DispId(0x600200d2)]
        int LinkZoneStatus([In] int linkNumber, [In] int zoneNumber);
        /// <summary>
        /// Most Grouped* and Queued* members take the container key first and the rank second:
        /// (entityLocation, rank) or (queueNumber, rank).
        /// </summary>
        [DispId(0x600200d3)]
        int GroupedEntitySequenceIndex([In] int entityLocation, [In] int rank);
        [DispId(0x600200d4)]
        int GroupedEntityLocation([In] int representativeEntityLocation, [In] int entRank);
        [DispId(0x600200d5)]
        int GroupedEntityStation([In] int entityLocation, [In] int rank);
        [DispId(0x600200d6)]
        int GroupedEntitySequence([In] int entityLocation, [In] int rank);
        [DispId(0x600200d7)]
        int QueuedEntitySequenceIndex([In] int queueNumber, [In] int rank);
        /// <summary>
        /// QueueEntityLocationAtRank reverses the usual order and takes (rank, queueNumber). Both
        /// are ints, so a swapped call compiles and silently reads the wrong entity; keep the order
        /// as declared.
        /// </summary>
        [DispId(0x600200d8)]
        int QueueEntityLocationAtRank([In] int rank, [In] int queueNumber);
        [DispId(0x600200d9)]
        int QueuedEntityStation([In] int queueNumber, [In] int rank);
        [DispId(0x600200da)]
        int QueuedEntitySequence([In] int queueNumber, [In] int rank);
        [DispId(0x600200db)]
        int SetMember([In] int setNumber, [In] int setIndex);
        [DispId(0x600200dc)]
        int SetMemberIndex([In] int setNumber, [In] int memberNumber);
        [DispId(0x600200dd)]
        int SequenceStationOffset([In] int entityLocation, [In] int offset);
        [DispId(0x600200de)]
        int TransporterUnitSizeType([In] int transporterNumber, [In] int unitNumber);
        [DispId(0x600200df)]
        int TransporterUnitDestinationLink([In] int transporterNumber, [In] int unitNumber);
        [DispId(0x600200e0)]
        int TransporterUnitDestinationIntersection([In] int transporterNumber, [In] int unitNumber);
        [DispId(0x600200e1)]
        int TransporterUnitDestinationZoneNumber([In] int transporterNumber, [In] int unitNumber);
        [DispId(0x600200e2)]
        int LinkConnectingBetweenIntersections([In] int beginIntersectionNumber, [In] int endIntersectionNumber);
        [DispId(0x600200e3)]
        int TransporterLocation([In] int transporterNumber, [In] int unitNumber);
        [DispId(0x600200e4)]
        int TransporterLinkLocation([In] int transporterNumber, [In] int unitNumber);
        [DispId(0x600200e5)]
        int TransporterUnitZoneLocation([In] int transporterNumber, [In] int unitNumber);
        [DispId(0x600200e6)]
        int TransporterUnitSize([In] int transporterNumber, [In] int unitNumber);
        /// <summary>
        /// The AttributesSum members add one attribute number over the entities of a group or a
        /// queue and return the total as a double.
        /// </summary>
        [DispId(0x600200e7)]
        double GroupedEntityAttributesSum([In] int entityLocation, [In] int attributeNumber);
        [DispId(0x600200e8)]
        double QueuedEntityAttributesSum([In] int queueNumber, [In] int attributeNumber);
        [DispId(0x600200e9)]
        double FrequencyCategoryAverage([In] int frequencyNumber, [In] int category);
        [DispId(0x600200ea)]
        double FrequencyCategoryCount([In] int frequencyNumber, [In] int category);
        [DispId(0x600200eb)]
        double FrequencyTimeInCategory([In] int frequencyNumber, [In] int category);
        [DispId(0x600200ec)]
        double TransporterUnitZoneArrivalTime([In] int transporterNumber, [In] int unitNumber);
        [DispId(0x600200ed)]
        double TransporterUnitTimeWaitingInZone([In] int transporterNumber, [In] int unitNumber);
        [DispId(0x600200ee)]
        double ConveyorEntityLocation([In] int conveyorNumber, [In] int entityLocation);
        /// <summary>
        /// StringEvaluateFormula sends its text as a BSTR and returns a double, so it suits
        /// formulas with a numeric result.
        /// </summary>
        [DispId(0x600200ef)]
        double StringEvaluateFormula([MarshalAs(UnmanagedType.BStr), In] string formulaString);
        [DispId(0x600200f0)]
        int EntityDistanceToTransporter([In] int transporterNumber, [In] int stationNumber, [In] int p3);
        [DispId(0x600200f1)]
        int DistanceSetValue([In] int distanceSetNumber, [In] int startStationNumber, [In] int endStationNumber);
        [DispId(0x600200f2)]
        int NetworkDistance([In] int networkNumber, [In] int beginIntersectionNumber, [In] int endIntersectionNumber);
        [DispId(0x600200f3)]
        int NetworkNextTravelIntersection([In] int networkNumber, [In] int beginIntersectionNumber, [In] int destinationIntersectionNumber);
        [DispId(0x600200f4)]
        int SegmentLength([In] int segmentSet, [In] int startStation, [In] int endStation);
        /// <summary>
        /// Optional with DefaultParameterValue(0) lets C# callers omit index1 and index2; omitted
        /// arguments are passed as 0. SymbolNumber("X") therefore sends ("X", 0, 0), and
        /// SymbolNumber("X", 2) sends ("X", 2, 0).
        /// </summary>
        [DispId(0x600200f5)]
        int SymbolNumber([MarshalAs(UnmanagedType.BStr), In] string symbolString, [Optional, DefaultParameterValue(0), In] int index1, [Optional, DefaultParameterValue(0), In] int index2);
        [DispId(0x600200f6)]
        double AttributeValue([In] int entityLocation, [In] int attributeNumber, [In] int index1, [In] int index2);
        [DispId(0x600200f7)]
        double ExpressionValueWithIndices([In] int expressionInstanceNumber, [In] int index1, [In] int index2);
        [DispId(0x600200f8)]
        double VariableValue([In] int variableNumber, [In] int index1, [In] int index2);
        [DispId(0x600200f9)]
        double GroupedEntityAttribute([In] int entityLocation, [In] int rank, [In] int attributeNumber);
        [DispId(0x600200fa)]
        double QueuedEntityAttribute([In] int queueNumber, [In] int rank, [In] int attributeNumber);
        [DispId(0x600200fb)]
        double FrequencyCategoryLimit([In] int frequencyNumber, [In] int category, [In] int whichLimit);
        /// <summary>
        /// ConstructString takes a value of the smSimanConstructType type plus two ints named p2
        /// and p3, and returns a managed string copied from the server's BSTR.
        /// </summary>
        [DispId(0x600200fc)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string ConstructString([In] smSimanConstructType p1, [In] int p2, [In] int p3);
        /// <summary>
        /// Each *PS sampler takes a parameter set number and a random stream number, reading its
        /// distribution values from that set. The later samplers without PS take their distribution
        /// values directly as doubles. Every sampler takes the random stream as its last argument.
        /// </summary>
        [DispId(0x600200fd)]
        double SampleContinuousEmpiricalPS([In] int parameterSet, [In] int randomStream);
        [DispId(0x600200fe)]
        double SampleRandomPS([In] int randomStream);
        [DispId(0x600200ff)]
        double SampleBetaPS([In] int parameterSet, [In] int randomStream);
        [DispId(0x60020100)]
        double SampleDiscreteEmpiricalPS([In] int parameterSet, [In] int randomStream);
        [DispId(0x60020101)]
        double SampleErlangPS([In] int parameterSet, [In] int randomStream);
        [DispId(0x60020102)]
        double SampleExponentialPS([In] int parameterSet, [In] int randomStream);
        [DispId(0x60020103)]
        double SampleGammaPS([In] int parameterSet, [In] int randomStream);
        [DispId(0x60020104)]
        double SamplePoissonPS([In] int parameterSet, [In] int randomStream);
        [DispId(0x60020105)]
        double SampleJohnsonPS([In] int parameterSet, [In] int randomStream);
        [DispId(0x60020106)]
        double SampleLognormalPS([In] int parameterSet, [In] int randomStream);
        [DispId(0x60020107)]
        double SampleNormalPS([In] int parameterSet, [In] int randomStream);
        [DispId(0x60020108)]
        double SampleTriangularPS([In] int parameterSet, [In] int randomStream);
        [DispId(0x60020109)]
        double SampleUniformPS([In] int parameterSet, [In] int randomStream);
        [DispId(0x6002010a)]
        double SampleWeibullPS([In] int parameterSet, [In] int randomStream);
        [DispId(0x6002010b)]
        double SampleExponential([In] double mean, [In] int randomStream);
        [DispId(0x6002010c)]
        double SamplePoisson([In] double mean, [In] int randomStream);
        /// <summary>
        /// The empirical samplers take their table as a VARIANT, so the caller passes a boxed
        /// array. The separate numberOfValues tells the server how many entries to use, so it
        /// should not exceed the array's length.
        /// </summary>
        [DispId(0x6002010d)]
        double SampleContinuousEmpirical([MarshalAs(UnmanagedType.Struct), In] object arrayOfValues, [In] int numberOfValues, [In] int randomStream);
        [DispId(0x6002010e)]
        double SampleDiscreteEmpirical([MarshalAs(UnmanagedType.Struct), In] object arrayOfValues, [In] int numberOfValues, [In] int randomStream);
        [DispId(0x6002010f)]
        double SampleErlang([In] double mean, [In] int k, [In] int randomStream);
        [DispId(0x60020110)]
        double SampleBeta([In] double alpha1, [In] double alpha2, [In] int randomStream);
        [DispId(0x60020111)]
        double SampleGamma([In] double beta, [In] double alpha, [In] int randomStream);
        [DispId(0x60020112)]
        double SampleLognormal([In] double mean, [In] double standardDeviation, [In] int randomStream);
        [DispId(0x60020113)]
        double SampleUniform([In] double minimum, [In] double maximum, [In] int randomStream);
        [DispId(0x60020114)]
        double SampleWeibull([In] double beta, [In] double alpha, [In] int randomStream);
        [DispId(0x60020115)]
        double SampleNormal([In] double mean, [In] double standardDeviation, [In] int randomStream);
        [DispId(0x60020116)]
        double SampleTriangular([In] double minimum, [In] double mode, [In] double maximum, [In] int randomStream);
        /// <summary>
        /// SampleJohnson takes four doubles, the last named p4, before the random stream. Like
        /// every sampler here it returns a double.
        /// </summary>
        [DispId(0x60020117)]
        double SampleJohnson([In] double gamma, [In] double delta, [In] double lambda, [In] double p4, [In] int randomStream);
        /// <summary>
        /// These two initial-value members are setters with no matching getter in this interface,
        /// so the values they write cannot be read back through ISIMAN. Later fractional and
        /// variant setters of the same kind follow the same pattern.
        /// </summary>
        [DispId(0x60020118)]
        void set_InitialVariableArrayValue([In] int index, [In] double p1);
        [DispId(0x60020119)]
        void set_InitialResourceCapacity([In] int resourceNumber, [In] int p1);
        /// <summary>
        /// TypeLibFunc(0x40) is the FHidden flag, which marks the member as hidden from type
        /// browsers; calls still work. Every out parameter must be supplied as a variable. The
        /// three names come back as managed strings copied from BSTRs, and the remaining values
        /// come back as ints.
        /// </summary>
        [TypeLibFunc(0x40), DispId(0x60020120)]
        void VariableInformation([In] int variableNumber, [MarshalAs(UnmanagedType.BStr)] out string Name, [MarshalAs(UnmanagedType.BStr)] out string categoryName, [MarshalAs(UnmanagedType.BStr)] out string responseCategoryName, out int clearOption, out int startingVariableIndex, out int endingVariableIndex, out int numDimensions, out int firstLowerLimit, out int firstUpperLimit, out int secondLowerLimit, out int secondUpperLimit);
        /// <summary>
        /// DispIds need not follow declaration order: ResourceIdleCost and ResourceUsageCost use
        /// ids above those of the members that follow. Dispatch calls use the id, but vtable calls
        /// use the position, so both the id and the place in the list must stay as they are.
        /// </summary>
        [DispId(0x60020121)]
        double ResourceBusyCost([In] int resourceNumber);
        [DispId(0x60020187)]
        double ResourceIdleCost([In] int resourceNumber);
        [DispId(0x60020188)]
        double ResourceUsageCost([In] int resourceNumber);
        /// <summary>
        /// The four conversion members scale a duration given in seconds, minutes, hours or days
        /// into the model's base time unit. All take and return doubles.
        /// </summary>
        [DispId(0x60020122)]
        double SecondsToBaseTime([In] double timeDurationInSeconds);
        [DispId(0x60020123)]
        double MinutesToBaseTime([In] double timeDurationInMinutes);
        [DispId(0x60020124)]
        double HoursToBaseTime([In] double timeDurationInHours);
        [DispId(0x60020125)]
        double DaysToBaseTime([In] double timeDurationInDays);
        [DispId(0x60020126)]
        double ScheduleCurrentValue([In] int scheduleNumber);
        [DispId(0x60020127)]
        double ResourceTotalQuantitySeized([In] int resourceNumber);
        [DispId(0x60020128)]
        int GroupType([In] int entityLocation);
        [DispId(0x60020129)]
        double ResourceInstantaneousUtilization([In] int resourceNumber);
        /// <summary>
        /// The entity cost and time members from here each take one entity location and return a
        /// double. The *Difference variants that follow mirror the same sequence name for name.
        /// </summary>
        [DispId(0x6002012a)]
        double EntityCreationTime([In] int entityLocation);
        [DispId(0x6002012b)]
        int EntitySerialNumber([In] int entityLocation);
        [DispId(0x6002012c)]
        double EntityNonValueAddedCost([In] int entityLocation);
        [DispId(0x6002012d)]
        double EntityNonValueAddedTime([In] int entityLocation);
        [DispId(0x6002012e)]
        double EntityOtherCost([In] int entityLocation);
        [DispId(0x6002012f)]
        double EntityOtherTime([In] int entityLocation);
        [DispId(0x60020130)]
        double EntityStartTime([In] int entityLocation);
        [DispId(0x60020131)]
        double EntityTransferCost([In] int entityLocation);
        [DispId(0x60020132)]
        double EntityTransferTime([In] int entityLocation);
        [DispId(0x60020133)]
        double EntityValueAddedCost([In] int entityLocation);
        [DispId(0x60020134)]
        double EntityValueAddedTime([In] int entityLocation);
        [DispId(0x60020135)]
        double EntityWaitCost([In] int entityLocation);
        [DispId(0x60020136)]
        double EntityWaitTime([In] int entityLocation);
        [DispId(0x60020137)]
        double EntityNonValueAddedCostDifference([In] int entityLocation);
        [DispId(0x60020138)]
        double EntityNonValueAddedTimeDifference([In] int entityLocation);
        [DispId(0x60020139)]
        double EntityOtherCostDifference([In] int entityLocation);
        [DispId(0x6002013a)]
        double EntityOtherTimeDifference([In] int entityLocation);
        [DispId(0x6002013b)]
        double EntityStartTimeDifference([In] int entityLocation);
        [DispId(0x6002013c)]
        double EntityTransferCostDifference([In] int entityLocation);
        [DispId(0x6002013d)]
        double EntityTransferTimeDifference([In] int entityLocation);
        [DispId(0x6002013e)]
        double EntityValueAddedCostDifference([In] int entityLocation);
        [DispId(0x6002013f)]
        double EntityValueAddedTimeDifference([In] int entityLocation);
        [DispId(0x60020140)]
        double EntityWaitCostDifference([In] int entityLocation);
        [DispId(0x60020141)]
        double EntityWaitTimeDifference([In] int entityLocation);
        [DispId(0x60020142)]
        int EntityCurrentStation([In] int entityLocation);
        [DispId(0x60020143)]
        int EntityPlannedStation([In] int entityLocation);
        /// <summary>
        /// The Initial* members take an entityType rather than an entity location, so they describe
        /// a type's starting values and do not depend on any live entity. InitialEntityPicture
        /// returns int while its neighbors return double.
        /// </summary>
        [DispId(0x60020144)]
        double InitialEntityHoldCostRate([In] int entityType);
        [DispId(0x60020145)]
        double InitialEntityNonValueAddedCost([In] int entityType);
        [DispId(0x60020146)]
        double InitialEntityOtherCost([In] int entityType);
        [DispId(0x60020147)]
        int InitialEntityPicture([In] int entityType);
        [DispId(0x60020148)]
        double InitialEntityTransferCost([In] int entityType);
        [DispId(0x60020149)]
        double InitialEntityValueAddedCost([In] int entityType);
        [DispId(0x6002014a)]
        double InitialEntityWaitCost([In] int entityType);
        /// <summary>
        /// The system-wide totals from here to SystemTotalCost take no arguments and return
        /// doubles. The per-type entity counts below take an entityType and return ints.
        /// </summary>
        [DispId(0x6002014b)]
        double EntitiesValueAddedCost();
        [DispId(0x6002014c)]
        double EntitiesNonValueAddedCost();
        [DispId(0x6002014d)]
        double EntitiesWaitCost();
        [DispId(0x6002014e)]
        double EntitiesTransferCost();
        [DispId(0x6002014f)]
        double EntitiesOtherCost();
        [DispId(0x60020150)]
        double EntitiesTotalCost();
        [DispId(0x60020151)]
        double ResourcesUsageCost();
        [DispId(0x60020152)]
        double ResourcesBusyCost();
        [DispId(0x60020153)]
        double ResourcesIdleCost();
        [DispId(0x60020154)]
        double ResourcesTotalCost();
        [DispId(0x60020155)]
        double SystemTotalCost();
        [DispId(0x60020156)]
        int EntitiesNumberRecorded();
        [DispId(0x60020157)]
        double TimeSinceLastClear();
        [DispId(0x60020158)]
        int EntitiesNumberInOfType([In] int entityType);
        [DispId(0x60020159)]
        int EntitiesNumberOutOfType([In] int entityType);
        [DispId(0x6002015a)]
        int EntitiesNumberOfActiveOfType([In] int entityType);
        /// <summary>
        /// Station and Area members form parallel families of six times and six costs each. Every
        /// member takes one station or area number and returns a double.
        /// </summary>
        [DispId(0x6002015b)]
        double StationValueAddedTime([In] int stationNumber);
        [DispId(0x6002015c)]
        double StationNonValueAddedTime([In] int stationNumber);
        [DispId(0x6002015d)]
        double StationWaitTime([In] int stationNumber);
        [DispId(0x6002015e)]
        double StationTransferTime([In] int stationNumber);
        [DispId(0x6002015f)]
        double StationOtherTime([In] int stationNumber);
        [DispId(0x60020160)]
        double StationTotalTime([In] int stationNumber);
        [DispId(0x60020161)]
        double StationValueAddedCost([In] int stationNumber);
        [DispId(0x60020162)]
        double StationNonValueAddedCost([In] int stationNumber);
        [DispId(0x60020163)]
        double StationWaitCost([In] int stationNumber);
        [DispId(0x60020164)]
        double StationTransferCost([In] int stationNumber);
        [DispId(0x60020165)]
        double StationOtherCost([In] int stationNumber);
        [DispId(0x60020166)]
        double StationTotalCost([In] int stationNumber);
        [DispId(0x60020167)]
        double AreaValueAddedTime([In] int areaNumber);
        [DispId(0x60020168)]
        double AreaNonValueAddedTime([In] int areaNumber);
        [DispId(0x60020169)]
        double AreaWaitTime([In] int areaNumber);
        [DispId(0x6002016a)]
        double AreaTransferTime([In] int areaNumber);
        [DispId(0x6002016b)]
        double AreaOtherTime([In] int areaNumber);
        [DispId(0x6002016c)]
        double AreaTotalTime([In] int areaNumber);
        [DispId(0x6002016d)]
        double AreaValueAddedCost([In] int areaNumber);
        [DispId(0x6002016e)]
        double AreaNonValueAddedCost([In] int areaNumber);
        [DispId(0x6002016f)]
        double AreaWaitCost([In] int areaNumber);
        [DispId(0x60020170)]
        double AreaTransferCost([In] int areaNumber);
        [DispId(0x60020171)]
        double AreaOtherCost([In] int areaNumber);
        [DispId(0x60020172)]
        double AreaTotalCost([In] int areaNumber);
        /// <summary>
        /// The MfgOrders members return ints. The *OfType variants take an entityType and the
        /// others take no argument.
        /// </summary>
        [DispId(0x60020173)]
        int MfgOrdersNumberReleased();
        [DispId(0x60020174)]
        int MfgOrdersNumberGoodCompleted();
        [DispId(0x60020175)]
        int MfgOrdersNumberBadCompleted();
        [DispId(0x60020176)]
        int MfgOrdersNumberReleasedOfType([In] int entityType);
        [DispId(0x60020177)]
        int MfgOrdersNumberGoodCompletedOfType([In] int entityType);
        [DispId(0x60020178)]
        int MfgOrdersNumberBadCompletedOfType([In] int entityType);
        [DispId(0x60020179)]
        double OperationParameterValue([In] int opParameterNumber, [In] int entityLocation);
        /// <summary>
        /// Each Calendar* member takes an elapsed time as a double and returns one int part of the
        /// date it maps to. CalendarDateToBaseTime works the other way, turning (year, month, day)
        /// into a double time value.
        /// </summary>
        [DispId(0x6002017a)]
        int CalendarYear([In] double elapsedTimeValue);
        [DispId(0x6002017b)]
        int CalendarMonth([In] double elapsedTimeValue);
        [DispId(0x6002017c)]
        int CalendarDayOfYear([In] double elapsedTimeValue);
        [DispId(0x6002017d)]
        int CalendarDayOfMonth([In] double elapsedTimeValue);
        [DispId(0x6002017e)]
        int CalendarDayOfWeek([In] double elapsedTimeValue);
        [DispId(0x6002017f)]
        int CalendarHour([In] double elapsedTimeValue);
        [DispId(0x60020180)]
        int CalendarMinute([In] double elapsedTimeValue);
        [DispId(0x60020181)]
        int CalendarSecond([In] double elapsedTimeValue);
        [DispId(0x60020182)]
        int CalendarWeek([In] double elapsedTimeValue);
        [DispId(0x60020183)]
        double CalendarDateToBaseTime([In] int year, [In] int month, [In] int day);
        [DispId(0x60020184)]
        double MaterialQuantityOnOrder([In] int materialNumber);
        [DispId(0x60020185)]
        double MaterialQuantityOnHand([In] int materialNumber);
        [DispId(0x60020186)]
        double MaterialQuantityRequiredForNotReleased([In] int materialNumber);
        [DispId(0x60020189)]
        double MaterialQuantityRequiredForReleased([In] int materialNumber);
        /// <summary>
        /// The fractional capacity accessors give a double view of the resource capacity that
        /// get_ResourceCapacity and set_ResourceCapacity expose as int. They have their own DispId,
        /// separate from the int pair.
        /// </summary>
        [DispId(0x6002018a)]
        double get_ResourceCapacityFractional([In] int resourceNumber);
        [DispId(0x6002018a)]
        void set_ResourceCapacityFractional([In] int resourceNumber, [In] double capacity);
        [DispId(0x6002018b)]
        double ResourceNumberBusyFractional([In] int resourceNumber);
        [DispId(0x6002018c)]
        void set_InitialResourceCapacityFractional([In] int resourceNumber, [In] double p1);
        /// <summary>
        /// The lowercase name get_entityType is matched by vtable position and dispatch id, not by
        /// spelling, so it pairs with set_entityType through their shared DispId.
        /// </summary>
        [DispId(0x6002018d)]
        int get_entityType([In] int entityLocation);
        [DispId(0x6002018d)]
        void set_entityType([In] int entityLocation, [In] int Type);
        [DispId(0x6002018e)]
        double get_EntityHoldCostRate([In] int entityLocation);
        [DispId(0x6002018e)]
        void set_EntityHoldCostRate([In] int entityLocation, [In] double rate);
        /// <summary>
        /// From here DispIds are written in decimal but sit in the same range as the hex ids;
        /// 1610744208 equals 0x60020190. Tank capacity and level have setters, while net rate and
        /// the added and removed quantities are getter-only.
        /// </summary>
        [DispId(1610744208)]
        double get_TankCapacity([In] int tankNumber);
        [DispId(1610744208)]
        void set_TankCapacity([In] int tankNumber, [In] double capacity);
        [DispId(1610744209)]
        double get_TankLevel([In] int tankNumber);
        [DispId(1610744209)]
        void set_TankLevel([In] int tankNumber, [In] double level);
        [DispId(1610744210)]
        double get_TankNetRate([In] int tankNumber);
        [DispId(1610744211)]
        double get_TankQtyAdded([In] int tankNumber);
        [DispId(1610744212)]
        double get_TankQtyRemoved([In] int tankNumber);
        /// <summary>
        /// Regulator members take a regulator number. Only the maximum rate has a setter; state,
        /// rate, the quantities and the linked tank are read-only here. get_RegulatorTank returns
        /// an int tank number that can be passed to the Tank members above.
        /// </summary>
        [DispId(1610744213)]
        double get_RegulatorMaxRate([In] int regulatorNumber);
        [DispId(1610744213)]
        void set_RegulatorMaxRate([In] int regulatorNumber, [In] double rate);
        [DispId(1610744214)]
        int get_RegulatorState([In] int regulatorNumber);
        [DispId(1610744215)]
        double get_RegulatorRate([In] int regulatorNumber);
        [DispId(1610744216)]
        double get_RegulatorQtyAdded([In] int regulatorNumber);
        [DispId(1610744217)]
        double get_RegulatorQtyRemoved([In] int regulatorNumber);
        [DispId(1610744218)]
        int get_RegulatorTank([In] int regulatorNumber);
        /// <summary>
        /// get_SensorLocation shares DispId 1610744220 with set_SensorLocation, which is declared
        /// several members later. Because vtable slots follow declaration order, the two must stay
        /// in these separate positions. get_SensorTank returns a tank number usable with the Tank
        /// members.
        /// </summary>
        [DispId(1610744220)]
        double get_SensorLocation([In] int sensorID);
        [DispId(1610744221)]
        int get_SensorState([In] int sensorID);
        [DispId(1610744221)]
        void set_SensorState([In] int sensorID, [In] int State);
        [DispId(1610744222)]
        int get_SensorTank([In] int sensorID);
        [DispId(1610744223)]
        int get_SensorIsCovered([In] int sensorID);

        /// <summary>
        /// get_FlowRate takes a source and a destination regulator number and returns the rate
        /// between them.
        /// </summary>
        [DispId(1610744320)]
        double get_FlowRate([In] int numSrcReg, [In] int numDestReg);

        /// <summary>
        /// In COM interop a bool return marshals as VARIANT_BOOL by default, so the server's true
        /// or false arrives as an ordinary managed bool. A caller can test an int location with
        /// this before passing it to entity members.
        /// </summary>
        [DispId(1610744322)]
        bool get_EntityLocationIsValid([In] int entityLocation);

        [DispId(1610744220)]
        void set_SensorLocation([In] int sensorID, [In] double location);

        /// <summary>
        /// VARIANT returns and arguments let variables hold non-numeric data. The marshaler maps
        /// the VARIANT to a boxed managed value, for example VT_R8 to double and VT_BSTR to string.
        /// Callers should check the runtime type or VariableDataType before casting.
        /// </summary>
        [DispId(1610744323)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_VariableArrayValueAsVariant([In] int variableNumber);

        [DispId(1610744323)]
        void set_VariableArrayValueAsVariant([In] int variableNumber, [MarshalAs(UnmanagedType.Struct), In] object value);


        [DispId(1610744324)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object ExpressionValueAsVariant([In] int expressionNumber);

        /// <summary>
        /// VariableDataType returns an smDataType for a variable number, and AttributeDataType does
        /// the same for an attribute number. Both can tell a caller which managed type to expect
        /// from the AsVariant accessors.
        /// </summary>
        [DispId(1610744325)]
        smDataType VariableDataType([In] int variableNumber);

        /// <summary>
        /// Like the other initial setters above, this one writes an initial value without a
        /// matching getter, here as a VARIANT so non-numeric values can be given.
        /// </summary>
        [DispId(1610744326)]
        void set_InitialVariableArrayValueAsVariant([In] int index, [MarshalAs(UnmanagedType.Struct), In] object p1);

        [DispId(1610744327)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_EntityAttributeAsVariant([In] int entityLocation, [In] int attributeNumber);

        [DispId(1610744327)]
        void set_EntityAttributeAsVariant([In] int entityLocation, [In] int attributeNumber, [MarshalAs(UnmanagedType.Struct), In] object value);

        [DispId(1610744328)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object GroupedEntityAttributeAsVariant([In] int entityLocation, [In] int rank, [In] int attributeNumber);

        [DispId(1610744329)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object QueuedEntityAttributeAsVariant([In] int queueNumber, [In] int rank, [In] int attributeNumber);

        [DispId(1610744330)]
        smDataType AttributeDataType([In] int attributeNumber);

        /// <summary>
        /// Force members come in sets of three for variables and for expressions: SetForce stores a
        /// VARIANT forced value, RemoveForce clears it, and IsForced returns a VARIANT_BOOL
        /// marshaled to bool.
        /// </summary>
        [DispId(1610744331)]
        void VariableSetForce([In] int variableNumber, [MarshalAs(UnmanagedType.Struct), In] object forcedValue);

        [DispId(1610744332)]
        void VariableRemoveForce([In] int variableNumber);

        [DispId(1610744333)]
        bool VariableIsForced([In] int variableNumber);

        [DispId(1610744334)]
        void ExpressionSetForce([In] int expressionNumber, [MarshalAs(UnmanagedType.Struct), In] object forcedValue);

        [DispId(1610744335)]
        void ExpressionRemoveForce([In] int expressionNumber);

        [DispId(1610744336)]
        bool ExpressionIsForced([In] int expressionNumber);

        /// <summary>
        /// UBoundRow and UBoundCol identify the array by its name as a BSTR rather than by number,
        /// and each returns an int bound.
        /// </summary>
        [DispId(1610744337)]
        int UBoundRow([In, MarshalAs(UnmanagedType.BStr)] string ArrayName);

        [DispId(1610744338)]
        int UBoundCol([In, MarshalAs(UnmanagedType.BStr)] string ArrayName);

    }
}
