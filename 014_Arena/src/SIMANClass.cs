/*
 * Exposes a COM-created object to managed code as a class made up only of extern methods. The
 * runtime supplies each body and forwards the call, with its int, double, string or object
 * arguments, to the COM object registered under the GUID on the class; that object is created when
 * the class is constructed with new. The class has no class interface, so calls reach the COM side
 * through the two interfaces it implements. Strings travel as BSTRs and object arguments as
 * VARIANTs, and because no method uses PreserveSig, a failing HRESULT comes back to the caller as
 * an exception. This declaration holds no fields, so every value read or written lives in the COM
 * object, and each get_ and set_ pair shares one DispId, which late-bound clients see as a single
 * indexed property.
 */
namespace Arena
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    [ComImport, ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate), Guid("038FE2F7-21E7-11D0-BE8D-0020AF0F614B")]
    public partial class SIMANClass : ISIMAN, SIMAN
    {
        /// <summary>
        /// Returns the limit as a double, while set_RunMaximumReplications below takes an int.
        /// Storing a value read here back through the setter needs an explicit cast in C#, which
        /// drops any fractional part: (int)4.0 is 4 and (int)4.7 is also 4.
        /// </summary>
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_RunMaximumReplications();
        /// <summary>
        /// Shares its DispId with the getter above, so late-bound callers treat both as one
        /// property. The managed side checks no range, and any rejection by the COM object arrives
        /// as an exception.
        /// </summary>
        [DispId(0x60030004), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_RunMaximumReplications([In] int retval);
        /// <summary>
        /// An ordinary method with no SpecialName and no setter sharing its DispId, so this class
        /// offers no way to write the current replication number.
        /// </summary>
        [DispId(0x60030008), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int RunCurrentReplication();
        /// <summary>
        /// Returns a double, whereas set_IndexVariable further down, which shares this DispId,
        /// accepts only an int.
        /// </summary>
        [DispId(0x6003000a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_IndexVariable();
        /// <summary>
        /// Index-addressed getter: the int index is passed on unchanged with no bounds check, so
        /// only the COM object judges an out-of-range index. The same holds for every index or
        /// number argument in this class.
        /// </summary>
        [DispId(0x6003000c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_RateValue([In] int index);
        /// <summary>
        /// Reading a current value and its previous value takes two separate COM calls,
        /// get_RateValue and this one. Nothing here makes the pair atomic, so the two results
        /// reflect the COM object's state at two moments.
        /// </summary>
        [DispId(0x6003000d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_RatePreviousValue([In] int index);
        /// <summary>
        /// Level counterpart of get_RateValue; its setter uses the same DispId further down.
        /// </summary>
        [DispId(0x6003000e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_LevelValue([In] int index);
        /// <summary>
        /// Previous-value reader for levels. Like get_RatePreviousValue it has its own setter, so
        /// the previous value can be overwritten as well as read.
        /// </summary>
        [DispId(0x6003000f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_LevelPreviousValue([In] int index);
        /// <summary>
        /// Reads one slot of a variable array by a single flat index as a double.
        /// get_VariableArrayValueAsVariant further down takes a variableNumber and returns an
        /// object, marshaled from a VARIANT, instead.
        /// </summary>
        [DispId(0x60030010), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_VariableArrayValue([In] int index);
        /// <summary>
        /// Conveyor velocity comes back as a double. The conveyor's integer measures, such as
        /// ConveyorLength and ConveyorStatus, are separate plain methods further down rather than
        /// accessors.
        /// </summary>
        [DispId(0x60030011), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_ConveyorVelocity([In] int conveyorNumber);
        /// <summary>
        /// Per-transporter velocity. The per-unit accessor, get_TransporterUnitVelocity, also takes
        /// a unit number.
        /// </summary>
        [DispId(0x60030012), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_TransporterVelocity([In] int transporterNumber);
        /// <summary>
        /// The counter limit is an int, as is CounterValue further down; CounterClear and
        /// CounterRecordObservation act on the same counterNumber.
        /// </summary>
        [DispId(0x60030013), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern int get_CounterLimit([In] int counterNumber);
        /// <summary>
        /// Entity accessors take an int entityLocation. EntityCreate, ActiveEntity and the queue
        /// and calendar walkers return that same type, so an int from any of them can be passed
        /// straight in.
        /// </summary>
        [DispId(0x60030014), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern int get_EntitySequenceIndexAttribute([In] int entityLocation);
        /// <summary>
        /// Reads an entity's station attribute as an int. EntityCurrentStation and
        /// EntityPlannedStation further down are separate read-only methods.
        /// </summary>
        [DispId(0x60030015), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern int get_EntityStationAttribute([In] int entityLocation);
        /// <summary>
        /// This sequence getter, get_EntitySequenceIndexAttribute and get_EntityStationAttribute
        /// all have setters at the same DispIds further down.
        /// </summary>
        [DispId(0x60030016), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern int get_EntitySequenceAttribute([In] int entityLocation);
        /// <summary>
        /// Integer capacity. get_ResourceCapacityFractional uses a different DispId, so the two are
        /// distinct COM members, and a caller wanting a fractional value must call that one.
        /// </summary>
        [DispId(0x60030017), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern int get_ResourceCapacity([In] int resourceNumber);
        /// <summary>
        /// Station-to-intersection accessor. Its setter further down takes the station number first
        /// and the new intersection number second.
        /// </summary>
        [DispId(0x60030018), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern int get_IntersectionNumber([In] int stationNumber);
        /// <summary>
        /// Resource state comes back as a raw int. This class defines no enum for its values,
        /// unlike ConstructString and VariableDataType, which use smSimanConstructType and
        /// smDataType.
        /// </summary>
        [DispId(0x60030019), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern int get_ResourceState([In] int resourceNumber);
        /// <summary>
        /// Two-key accessor taking transporter first and unit second, the order the other
        /// TransporterUnit methods use. EntityDistanceToTransporter is the exception: it puts a
        /// station number between them.
        /// </summary>
        [DispId(0x6003001a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern int get_TransporterUnitStatus([In] int transporterNumber, [In] int unitNumber);
        /// <summary>
        /// The sequence set number comes first and the position within it second. Both are ints, so
        /// swapping them compiles, and only the COM object can catch the mistake.
        /// </summary>
        [DispId(0x6003001b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern int get_SequenceStation([In] int sequenceSetNumber, [In] int index);
        /// <summary>
        /// Parameter set first, parameter number second. ParameterNumberOfValues further down
        /// returns the count for one set.
        /// </summary>
        [DispId(0x6003001c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_ParameterValue([In] int parameterSetNumber, [In] int parameterNumber);
        /// <summary>
        /// Velocity of one unit of a transporter, with a matching setter; get_TransporterVelocity,
        /// by contrast, takes no unit.
        /// </summary>
        [DispId(0x6003001d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_TransporterUnitVelocity([In] int transporterNumber, [In] int unitNumber);
        /// <summary>
        /// Keyed by a double x value passed as is, so rounding on the caller's side reaches the COM
        /// object unchanged: 0.1 + 0.2 arrives as 0.30000000000000004, not 0.3.
        /// </summary>
        [DispId(0x6003001e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_TableFunction([In] int tableNumber, [In] double xValue);
        /// <summary>
        /// Reads an attribute as a double. get_EntityAttributeAsVariant further down reads
        /// attributes as an object, and AttributeValue adds two extra indices.
        /// </summary>
        [DispId(0x6003001f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_EntityAttribute([In] int entityLocation, [In] int attributeNumber);
        /// <summary>
        /// Accepts an int although get_IndexVariable returns a double under the same DispId.
        /// Passing a double requires a cast, which truncates toward zero, so (int)-2.5 becomes -2.
        /// </summary>
        [DispId(0x6003000a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_IndexVariable([In] int retval);
        /// <summary>
        /// From here to set_EntityAttribute, each setter takes the same keys as its getter and then
        /// the new value last, in a parameter named retval. Keep that order: many keys and values
        /// share a type, so a swapped call still compiles.
        /// </summary>
        [DispId(0x6003000c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_RateValue([In] int index, [In] double retval);
        /// <summary>
        /// Writes the previous rate value independently of the current one; nothing on the managed
        /// side updates one when the other is set.
        /// </summary>
        [DispId(0x6003000d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_RatePreviousValue([In] int index, [In] double retval);
        /// <summary>
        /// Level setter. The double is sent as given, including NaN or infinity, because the
        /// managed side does not filter values.
        /// </summary>
        [DispId(0x6003000e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_LevelValue([In] int index, [In] double retval);
        /// <summary>
        /// Overwrites the previous level value for one index, through the DispId shared with
        /// get_LevelPreviousValue.
        /// </summary>
        [DispId(0x6003000f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_LevelPreviousValue([In] int index, [In] double retval);
        /// <summary>
        /// Double-only setter for a variable slot; set_VariableArrayValueAsVariant near the end of
        /// the class accepts an object instead.
        /// </summary>
        [DispId(0x60030010), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_VariableArrayValue([In] int index, [In] double retval);
        /// <summary>
        /// Sends a new double velocity for one conveyor number.
        /// </summary>
        [DispId(0x60030011), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_ConveyorVelocity([In] int conveyorNumber, [In] double retval);
        /// <summary>
        /// Sets the velocity for a whole transporter; set_TransporterUnitVelocity addresses a
        /// single unit.
        /// </summary>
        [DispId(0x60030012), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_TransporterVelocity([In] int transporterNumber, [In] double retval);
        /// <summary>
        /// Both arguments are ints, so set_CounterLimit(5, 2) and set_CounterLimit(2, 5) both
        /// compile yet address different counters.
        /// </summary>
        [DispId(0x60030013), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_CounterLimit([In] int counterNumber, [In] int retval);
        /// <summary>
        /// Entity setters take the entityLocation first and the int value second. As with
        /// set_CounterLimit, swapping the two ints compiles.
        /// </summary>
        [DispId(0x60030014), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_EntitySequenceIndexAttribute([In] int entityLocation, [In] int retval);
        /// <summary>
        /// Writes the station attribute as an int; moving an entity is a separate call,
        /// EntitySendToStation.
        /// </summary>
        [DispId(0x60030015), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_EntityStationAttribute([In] int entityLocation, [In] int retval);
        /// <summary>
        /// Sequence attribute setter for one entity location, sharing its DispId with the getter.
        /// </summary>
        [DispId(0x60030016), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_EntitySequenceAttribute([In] int entityLocation, [In] int retval);
        /// <summary>
        /// Integer capacity setter. set_ResourceCapacityFractional and set_InitialResourceCapacity
        /// are separate members with other DispIds.
        /// </summary>
        [DispId(0x60030017), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_ResourceCapacity([In] int resourceNumber, [In] int retval);
        /// <summary>
        /// Assigns an intersection number to a station number; both are ints, with the station
        /// first.
        /// </summary>
        [DispId(0x60030018), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_IntersectionNumber([In] int stationNumber, [In] int retval);
        /// <summary>
        /// Writes a raw int state; no enum constrains the value on the managed side.
        /// </summary>
        [DispId(0x60030019), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_ResourceState([In] int resourceNumber, [In] int retval);
        /// <summary>
        /// Three ints in the order transporter, unit, new status. They share a type, so their order
        /// is the only guard against mixing them up.
        /// </summary>
        [DispId(0x6003001a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_TransporterUnitStatus([In] int transporterNumber, [In] int unitNumber, [In] int retval);
        /// <summary>
        /// Writes one station into a sequence set at a position, with the set number first and the
        /// value last.
        /// </summary>
        [DispId(0x6003001b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_SequenceStation([In] int sequenceSetNumber, [In] int index, [In] int retval);
        /// <summary>
        /// A double in a key position fails to compile, but an int value widens silently to double,
        /// so set_ParameterValue(1, 2, 3) is accepted and writes 3.0.
        /// </summary>
        [DispId(0x6003001c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_ParameterValue([In] int parameterSetNumber, [In] int parameterNumber, [In] double retval);
        /// <summary>
        /// Per-unit velocity setter: transporter, unit, then the double velocity.
        /// </summary>
        [DispId(0x6003001d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_TransporterUnitVelocity([In] int transporterNumber, [In] int unitNumber, [In] double retval);
        /// <summary>
        /// xValue and retval are both doubles, so swapping them compiles. The x key is passed
        /// unrounded, as for get_TableFunction.
        /// </summary>
        [DispId(0x6003001e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_TableFunction([In] int tableNumber, [In] double xValue, [In] double retval);
        /// <summary>
        /// Writes a double attribute; set_EntityAttributeAsVariant further down writes to the same
        /// pair of keys with an object value.
        /// </summary>
        [DispId(0x6003001f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_EntityAttribute([In] int entityLocation, [In] int attributeNumber, [In] double retval);
        /// <summary>
        /// Takes no argument and returns an int of the kind that entity methods accept as
        /// entityLocation.
        /// </summary>
        [DispId(0x60030037), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int ActiveEntity();
        /// <summary>
        /// Frequency number first and category second, both ints; the other FrequencyCategory
        /// methods keep that order.
        /// </summary>
        [DispId(0x60030038), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double FrequencyCategoryStandardPercent([In] int frequencyNumber, [In] int category);
        /// <summary>
        /// Restricted-percent counterpart of the call above, with identical arguments.
        /// </summary>
        [DispId(0x60030039), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double FrequencyCategoryRestrictedPercent([In] int frequencyNumber, [In] int category);
        /// <summary>
        /// The object argument is marshaled as a VARIANT, so a managed array passed here reaches
        /// COM as a VARIANT holding a SAFEARRAY. This declaration does not fix the element type the
        /// COM side expects.
        /// </summary>
        [DispId(0x6003003a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void EntityAssignAttributes([In] int entityLocation, [In, MarshalAs(UnmanagedType.Struct)] object sourceArray);
        /// <summary>
        /// Fills destArray through an out VARIANT. The caller receives an object and must test or
        /// cast it, because the COM side decides its type. Paired with EntityAssignAttributes, it
        /// gives a read-modify-write of all attributes in two calls.
        /// </summary>
        [DispId(0x6003003b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void EntityCopyAttributes([In] int entityLocation, [MarshalAs(UnmanagedType.Struct)] out object destArray);
        /// <summary>
        /// Clears all statistics in one call; CounterClear, CStatClear, DStatClear, FrequencyClear
        /// and TallyClear below each clear a single numbered item.
        /// </summary>
        [DispId(0x6003003c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void StatisticsClearAll();
        /// <summary>
        /// Takes no arguments and returns nothing; WriteStringToReportFile is the call for writing
        /// caller-supplied text.
        /// </summary>
        [DispId(0x6003003d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void WriteSummaryReport();
        /// <summary>
        /// Takes one entity location; CalendarFirstEntity and CalendarNextEntity further down
        /// return ints of the same kind.
        /// </summary>
        [DispId(0x6003003e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void CalendarCancelEntity([In] int entityLocation);
        /// <summary>
        /// Clears one counter by number. The counter's value is read with CounterValue and its
        /// limit with get_CounterLimit.
        /// </summary>
        [DispId(0x6003003f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void CounterClear([In] int counterNumber);
        /// <summary>
        /// Clears one continuous statistic; the CStat readers further down take the same number.
        /// </summary>
        [DispId(0x60030040), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void CStatClear([In] int cstatNumber);
        /// <summary>
        /// Clears one discrete statistic, matched by the DStat readers further down.
        /// </summary>
        [DispId(0x60030041), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void DStatClear([In] int dstatNumber);
        /// <summary>
        /// Clears one frequency by number; the Frequency readers further down take the same number.
        /// </summary>
        [DispId(0x60030042), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void FrequencyClear([In] int frequencyNumber);
        /// <summary>
        /// Clears one tally; TallyRecordObservation adds observations to it again.
        /// </summary>
        [DispId(0x60030043), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void TallyClear([In] int tallyNumber);
        /// <summary>
        /// The increment is a signed int passed as is, so the managed side accepts negative values;
        /// this declaration does not set how the COM object treats them.
        /// </summary>
        [DispId(0x60030044), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void CounterRecordObservation([In] int counterNumber, [In] int increment);
        /// <summary>
        /// Returns an int location for a new entity. This class keeps no record of it, so any later
        /// disposal through EntityDispose is up to the caller.
        /// </summary>
        [DispId(0x60030045), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int EntityCreate();
        /// <summary>
        /// Disposes by location. Only the COM object judges a location that was already disposed;
        /// get_EntityLocationIsValid further down can be checked first.
        /// </summary>
        [DispId(0x60030046), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void EntityDispose([In] int entityLocation);
        /// <summary>
        /// Sends one signal by number; SignalSendLimited adds a cap on how many are released.
        /// </summary>
        [DispId(0x60030047), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SignalSend([In] int signalNumber);
        /// <summary>
        /// Entity first, station second; EntitySendToBlockNumber and EntitySendToBlockLabel are the
        /// other send calls.
        /// </summary>
        [DispId(0x60030048), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void EntitySendToStation([In] int entityLocation, [In] int stationNumber);
        /// <summary>
        /// Both queue inserts share one signature, entity then queue, so choosing the wrong one of
        /// the pair still compiles.
        /// </summary>
        [DispId(0x60030049), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void EntityInsertIntoQueueByRank([In] int entityLocation, [In] int queueNumber);
        /// <summary>
        /// Plain insert with the same argument order as the by-rank version above.
        /// </summary>
        [DispId(0x6003004a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void EntityInsertIntoQueue([In] int entityLocation, [In] int queueNumber);
        /// <summary>
        /// Entity first, queue second, the same order as the insert calls.
        /// </summary>
        [DispId(0x6003004b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void QueueRemoveEntity([In] int entityLocation, [In] int queueNumber);
        /// <summary>
        /// Signal number first, then the release count as an int.
        /// </summary>
        [DispId(0x6003004c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void SignalSendLimited([In] int signalNumber, [In] int numberToRelease);
        /// <summary>
        /// The new picture is an int; InitialEntityPicture reads the per-type starting value.
        /// </summary>
        [DispId(0x6003004d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void EntitySetPicture([In] int entityLocation, [In] int newPicture);
        /// <summary>
        /// Adds one double observation to a tally; TallyNumberOfObservations and
        /// TallyLastObservation read back the count and the latest value.
        /// </summary>
        [DispId(0x6003004e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void TallyRecordObservation([In] int tallyNumber, [In] double value);
        /// <summary>
        /// The order is entity, block number, delay. EntitySendToBlockLabel further down puts the
        /// delay before the label, so the two calls are not interchangeable by position.
        /// </summary>
        [DispId(0x6003004f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void EntitySendToBlockNumber([In] int entityLocation, [In] int blockNumber, [In] double timeDelay);
        /// <summary>
        /// Same shape as EntitySendToBlockNumber: entity, event number, then a double delay.
        /// </summary>
        [DispId(0x60030050), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void EntityScheduleEvent([In] int entityLocation, [In] int eventNumber, [In] double timeDelay);
        /// <summary>
        /// The label is marshaled as a BSTR and comes last, after the delay, unlike
        /// EntitySendToBlockNumber, where the block comes before the delay.
        /// </summary>
        [DispId(0x60030051), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void EntitySendToBlockLabel([In] int entityLocation, [In] double timeDelay, [In, MarshalAs(UnmanagedType.BStr)] string blockLabel);
        [DispId(0x60030052), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void WriteStringToReportFile([In, MarshalAs(UnmanagedType.BStr)] string @string);
        /// <summary>
        /// Parameterless count; EntitiesNumberOfActiveOfType further down narrows it by entity
        /// type.
        /// </summary>
        [DispId(0x60030053), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int EntitiesNumberOfActive();
        /// <summary>
        /// Returns an int error value from the COM object. This is separate from the exceptions
        /// raised when a call's HRESULT fails.
        /// </summary>
        [DispId(0x60030054), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int ErrorValue();
        /// <summary>
        /// From here to VariableSymbolsMaximum, each method is a parameterless int query that makes
        /// one COM call every time it runs. Nothing is cached, so when one of them bounds a loop,
        /// read it once into a local rather than on every iteration.
        /// </summary>
        [DispId(0x60030055), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int RatesMaximum();
        /// <summary>
        /// Same pattern as RatesMaximum; levels are read and written by index through
        /// get_LevelValue and set_LevelValue.
        /// </summary>
        [DispId(0x60030056), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int LevelsMaximum();
        [DispId(0x60030057), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int VariablesMaximum();
        [DispId(0x60030058), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int XValuesMaximum();
        [DispId(0x60030059), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int ArrivalsMaximum();
        [DispId(0x6003005a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int OutputStatisticsMaximum();
        [DispId(0x6003005b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int AttributeSymbolsMaximum();
        [DispId(0x6003005c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int AttributesMaximum();
        [DispId(0x6003005d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int BlockagesMaximum();
        [DispId(0x6003005e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int SIMANBlocksMaximum();
        [DispId(0x6003005f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int CountersMaximum();
        [DispId(0x60030060), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int ConveyorsMaximum();
        [DispId(0x60030061), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int CStatsMaximum();
        [DispId(0x60030062), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int DistributionElementsMaximum();
        [DispId(0x60030063), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int DStatsMaximum();
        [DispId(0x60030064), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int ExpressionsMaximum();
        [DispId(0x60030065), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int FailuresMaximum();
        [DispId(0x60030066), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int FilesMaximum();
        [DispId(0x60030067), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int FrequenciesMaximum();
        [DispId(0x60030068), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int IntersectionsMaximum();
        [DispId(0x60030069), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int LinksMaximum();
        [DispId(0x6003006a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int NetworksMaximum();
        [DispId(0x6003006b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int ParametersMaximum();
        [DispId(0x6003006c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int QueuesMaximum();
        [DispId(0x6003006d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int RecipesMaximum();
        [DispId(0x6003006e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int ResourcesMaximum();
        [DispId(0x6003006f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int ReportLinesMaximum();
        [DispId(0x60030070), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int ReportsMaximum();
        [DispId(0x60030071), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int RulesMaximum();
        [DispId(0x60030072), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int SchedulesMaximum();
        [DispId(0x60030073), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int SeedsMaximum();
        [DispId(0x60030074), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int SequencesMaximum();
        [DispId(0x60030075), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int SetsMaximum();
        [DispId(0x60030076), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int StationsMaximum();
        [DispId(0x60030077), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int StoragesMaximum();
        [DispId(0x60030078), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int StatesetsMaximum();
        [DispId(0x60030079), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int StaticsMaximum();
        [DispId(0x6003007a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int TablesMaximum();
        [DispId(0x6003007b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int TalliesMaximum();
        [DispId(0x6003007c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int TransportersMaximum();
        [DispId(0x6003007d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int VariableSymbolsMaximum();
        /// <summary>
        /// Returns the trace level as an int; this class has no setter for it.
        /// </summary>
        [DispId(0x6003007e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int TraceLevel();
        /// <summary>
        /// Starts a walk that CalendarNextEntity continues: call this once, then pass each returned
        /// location to CalendarNextEntity. This class defines no sentinel for the end, so the stop
        /// value is whatever the COM object returns.
        /// </summary>
        [DispId(0x6003007f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int CalendarFirstEntity();
        /// <summary>
        /// The returned BSTR is marshaled into a managed string; a null BSTR from the COM side
        /// becomes null, so callers should allow for it.
        /// </summary>
        [DispId(0x60030080), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)][return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ProgramFile();
        /// <summary>
        /// Takes only the current entity location, so each call chains from whatever location the
        /// previous call returned.
        /// </summary>
        [DispId(0x60030081), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int CalendarNextEntity([In] int entityLocation);
        /// <summary>
        /// Returns the event number of an entity as an int; EntityEventTime further down gives the
        /// matching time as a double.
        /// </summary>
        [DispId(0x60030082), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int EntityEventNumber([In] int entityLocation);
        /// <summary>
        /// Returns an int count for one storage number.
        /// </summary>
        [DispId(0x60030083), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int StorageNumberOfEntities([In] int storageNumber);
        /// <summary>
        /// Together with QueueLastEntity, QueuePreviousEntity and QueueNextEntity, this lets a
        /// caller walk a queue in either direction; only the first and last calls take the queue
        /// number.
        /// </summary>
        [DispId(0x60030084), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int QueueFirstEntity([In] int queueNumber);
        /// <summary>
        /// Starting point for a backward walk with QueuePreviousEntity.
        /// </summary>
        [DispId(0x60030085), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int QueueLastEntity([In] int queueNumber);
        /// <summary>
        /// Takes only an entity location, so the queue is never passed to this call.
        /// </summary>
        [DispId(0x60030086), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int QueuePreviousEntity([In] int entityLocation);
        /// <summary>
        /// Forward step of the queue walk; no constant in this class defines the end-of-queue
        /// return value.
        /// </summary>
        [DispId(0x60030087), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int QueueNextEntity([In] int entityLocation);
        /// <summary>
        /// Takes an entity location, not a group number; GroupedEntityLocation and the other
        /// Grouped methods take the same location plus a rank.
        /// </summary>
        [DispId(0x60030088), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int GroupNumberOfEntities([In] int entityLocation);
        /// <summary>
        /// Returns an int count of entities in one queue, through one COM call per read.
        /// </summary>
        [DispId(0x60030089), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int QueueNumberOfEntities([In] int queueNumber);
        /// <summary>
        /// Busy count as an int; ResourceNumberBusyFractional further down returns a double.
        /// </summary>
        [DispId(0x6003008a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int ResourceNumberBusy([In] int resourceNumber);
        /// <summary>
        /// Returns an int failure count for one resource.
        /// </summary>
        [DispId(0x6003008b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int ResourceFailures([In] int resourceNumber);
        /// <summary>
        /// Returns an int for an entity location; EntitySerialNumber further down is a separate int
        /// query on the same location.
        /// </summary>
        [DispId(0x6003008c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int EntityNumber([In] int entityLocation);
        /// <summary>
        /// Returns the count of values in one parameter set; the set number is also the first
        /// argument of get_ParameterValue.
        /// </summary>
        [DispId(0x6003008d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int ParameterNumberOfValues([In] int parameterSetNumber);
        /// <summary>
        /// Returns an int count for one station.
        /// </summary>
        [DispId(0x6003008e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int StationEntitiesTransferring([In] int stationNumber);
        /// <summary>
        /// Current counter value as an int; set_CounterLimit and CounterClear act on the same
        /// number.
        /// </summary>
        [DispId(0x6003008f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int CounterValue([In] int counterNumber);
        /// <summary>
        /// Category count for one frequency; the category arguments of the FrequencyCategory
        /// methods are ints as well.
        /// </summary>
        [DispId(0x60030090), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int FrequencyNumberOfCategories([In] int frequencyNumber);
        /// <summary>
        /// The link queries from here take a single link number and return ints.
        /// </summary>
        [DispId(0x60030091), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int LinkZoneLength([In] int linkNumber);
        /// <summary>
        /// Link type as a raw int; no enum here names its values.
        /// </summary>
        [DispId(0x60030092), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int LinkType([In] int linkNumber);
        [DispId(0x60030093), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int IntersectionLength([In] int IntersectionNumber);
        /// <summary>
        /// Returns an int unit count for one transporter.
        /// </summary>
        [DispId(0x60030094), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int TransporterNumberOfUnits([In] int transporterNumber);
        /// <summary>
        /// Zone count for one link; LinkZoneStatus takes a zone number as its second argument.
        /// </summary>
        [DispId(0x60030095), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int LinkNumberOfZones([In] int linkNumber);
        /// <summary>
        /// Returns the direction as a raw int.
        /// </summary>
        [DispId(0x60030096), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int LinkTravelDirection([In] int linkNumber);
        /// <summary>
        /// Occupied zones as an int; LinkNumberOfZones gives the total.
        /// </summary>
        [DispId(0x60030097), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int LinkNumberOfOccupiedZones([In] int linkNumber);
        /// <summary>
        /// Returns an int busy count for one transporter.
        /// </summary>
        [DispId(0x60030098), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int TransporterNumberBusy([In] int transporterNumber);
        /// <summary>
        /// Status as a raw int, keyed by intersection number.
        /// </summary>
        [DispId(0x60030099), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int IntersectionStatus([In] int IntersectionNumber);
        /// <summary>
        /// A link's beginning and ending intersections come from two separate calls.
        /// LinkConnectingBetweenIntersections further down goes the other way, from two
        /// intersections to a link.
        /// </summary>
        [DispId(0x6003009a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int LinkBeginningIntersection([In] int linkNumber);
        /// <summary>
        /// Ending-intersection counterpart of the call above.
        /// </summary>
        [DispId(0x6003009b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int LinkEndingIntersection([In] int linkNumber);
        /// <summary>
        /// Returns an int quantity for one blockage.
        /// </summary>
        [DispId(0x6003009c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int BlockageQuantity([In] int blockageNumber);
        /// <summary>
        /// Member count for one set; SetMember and SetMemberIndex further down read individual
        /// members.
        /// </summary>
        [DispId(0x6003009d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int SetNumberOfMembers([In] int setNumber);
        /// <summary>
        /// Conveyor status as a raw int.
        /// </summary>
        [DispId(0x6003009e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int ConveyorStatus([In] int conveyorNumber);
        /// <summary>
        /// The conveyor measures from here are ints, except ConveyorLengthAccumulated, which
        /// returns a double.
        /// </summary>
        [DispId(0x6003009f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int ConveyorNumberConveyingCells([In] int conveyorNumber);
        [DispId(0x600300a0), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int ConveyorLength([In] int conveyorNumber);
        [DispId(0x600300a1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int ConveyorNumberAccumulatedEntities([In] int conveyorNumber);
        [DispId(0x600300a2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int ConveyorNumberConveyingEntities([In] int conveyorNumber);
        [DispId(0x600300a3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int ConveyorLengthConveying([In] int conveyorNumber);
        /// <summary>
        /// Time of the entity's event as a double, paired with EntityEventNumber.
        /// </summary>
        [DispId(0x600300a4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityEventTime([In] int entityLocation);
        /// <summary>
        /// Returns a double, unlike ConveyorLength and ConveyorLengthConveying, which return ints.
        /// </summary>
        [DispId(0x600300a5), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double ConveyorLengthAccumulated([In] int conveyorNumber);
        /// <summary>
        /// Double value of one expression. ExpressionValueWithIndices and ExpressionValueAsVariant
        /// further down give indexed and object results, and ExpressionSetForce and
        /// ExpressionRemoveForce take the same expression number.
        /// </summary>
        [DispId(0x600300a6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double ExpressionValue([In] int expressionNumber);
        /// <summary>
        /// The CStat, DStat and Tally readers below form parallel families. Each is keyed by one
        /// number and returns doubles: average, maximum, minimum and standard deviation, plus time
        /// period for CStat and DStat.
        /// </summary>
        [DispId(0x600300a7), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double CStatAverage([In] int cstatNumber);
        [DispId(0x600300a8), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double CStatMaximum([In] int cstatNumber);
        [DispId(0x600300a9), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double CStatMinimum([In] int cstatNumber);
        [DispId(0x600300aa), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double CStatStandardDeviation([In] int cstatNumber);
        [DispId(0x600300ab), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double CStatTimePeriod([In] int cstatNumber);
        /// <summary>
        /// The discrete statistic readers mirror the CStat ones above, one COM call per value.
        /// </summary>
        [DispId(0x600300ac), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double DStatAverage([In] int dstatNumber);
        [DispId(0x600300ad), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double DStatMaximum([In] int dstatNumber);
        [DispId(0x600300ae), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double DStatMinimum([In] int dstatNumber);
        [DispId(0x600300af), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double DStatStandardDeviation([In] int dstatNumber);
        [DispId(0x600300b0), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double DStatTimePeriod([In] int dstatNumber);
        /// <summary>
        /// The Tally readers have no time period but add TallyNumberOfObservations.
        /// </summary>
        [DispId(0x600300b1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double TallyAverage([In] int tallyNumber);
        [DispId(0x600300b2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double TallyMaximum([In] int tallyNumber);
        [DispId(0x600300b3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double TallyMinimum([In] int tallyNumber);
        /// <summary>
        /// The count comes back as a double; assigning it to an int needs an explicit cast.
        /// </summary>
        [DispId(0x600300b4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double TallyNumberOfObservations([In] int tallyNumber);
        [DispId(0x600300b5), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double TallyStandardDeviation([In] int tallyNumber);
        /// <summary>
        /// Returns frequency times as doubles; FrequencyTimeInCategory further down splits them by
        /// category.
        /// </summary>
        [DispId(0x600300b6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double FrequencyTotalTime([In] int frequencyNumber);
        [DispId(0x600300b7), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double FrequencyRestrictedTime([In] int frequencyNumber);
        /// <summary>
        /// Acceleration and deceleration are separate calls taking the same transporter number.
        /// </summary>
        [DispId(0x600300b8), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double TransporterAcceleration([In] int transporterNumber);
        [DispId(0x600300b9), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double TransporterDeceleration([In] int transporterNumber);
        [DispId(0x600300ba), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double LinkTurningVelocityFactor([In] int transporterNumber);
        /// <summary>
        /// Returns the velocity factor for one link as a double.
        /// </summary>
        [DispId(0x600300bb), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double LinkVelocityFactor([In] int linkNumber);
        /// <summary>
        /// Returns the velocity factor for one intersection as a double.
        /// </summary>
        [DispId(0x600300bc), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double IntersectionVelocityFactor([In] int IntersectionNumber);
        /// <summary>
        /// From here, each of the three statistic families exposes a half width, batch size, number
        /// of batches and last value, all as doubles. Batch counts must be cast before serving as
        /// int loop bounds.
        /// </summary>
        [DispId(0x600300bd), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double TallyHalfWidth([In] int tallyNumber);
        [DispId(0x600300be), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double TallyBatchSize([In] int tallyNumber);
        [DispId(0x600300bf), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double TallyNumberOfBatches([In] int tallyNumber);
        [DispId(0x600300c0), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double TallyLastObservation([In] int tallyNumber);
        [DispId(0x600300c1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double DStatHalfWidth([In] int dstatNumber);
        [DispId(0x600300c2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double DStatBatchSize([In] int dstatNumber);
        [DispId(0x600300c3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double DStatNumberOfBatches([In] int dstatNumber);
        [DispId(0x600300c4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double DStatLastValue([In] int dstatNumber);
        [DispId(0x600300c5), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double CStatHalfWidth([In] int cstatNumber);
        [DispId(0x600300c6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double CStatBatchSize([In] int cstatNumber);
        [DispId(0x600300c7), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double CStatNumberOfBatches([In] int cstatNumber);
        [DispId(0x600300c8), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double CStatLastValue([In] int cstatNumber);
        /// <summary>
        /// Returns the last value of one frequency as a double.
        /// </summary>
        [DispId(0x600300c9), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double FrequencyLastValue([In] int frequencyNumber);
        /// <summary>
        /// Value of one output statistic; the four readers after it summarise the same outputNumber
        /// across replications.
        /// </summary>
        [DispId(0x600300ca), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double OutputStatisticValue([In] int outputNumber);
        [DispId(0x600300cb), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double OutputMaximumAcrossReplications([In] int outputNumber);
        [DispId(0x600300cc), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double OutputMinimumAcrossReplications([In] int outputNumber);
        [DispId(0x600300cd), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double OutputAverageAcrossReplications([In] int outputNumber);
        /// <summary>
        /// Half width across replications, the last of the four summaries.
        /// </summary>
        [DispId(0x600300ce), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double OutputHalfWidthAcrossReplications([In] int outputNumber);
        /// <summary>
        /// All three batch readers take the statistic number first and the batch number second. The
        /// batch count comes from TallyNumberOfBatches and its DStat and CStat twins as a double.
        /// </summary>
        [DispId(0x600300cf), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double TallyBatchAverage([In] int tallyNumber, [In] int batchNumber);
        [DispId(0x600300d0), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double DStatBatchAverage([In] int dstatNumber, [In] int batchNumber);
        [DispId(0x600300d1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double CStatBatchAverage([In] int cstatNumber, [In] int batchNumber);
        /// <summary>
        /// Link first, zone second, both ints.
        /// </summary>
        [DispId(0x600300d2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int LinkZoneStatus([In] int linkNumber, [In] int zoneNumber);
        /// <summary>
        /// The Grouped readers take an entity location first and a rank second, while the Queued
        /// readers below start with a queue number instead.
        /// </summary>
        [DispId(0x600300d3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int GroupedEntitySequenceIndex([In] int entityLocation, [In] int rank);
        /// <summary>
        /// Returns the location of the grouped entity at a rank; that int can be passed to any
        /// entityLocation parameter.
        /// </summary>
        [DispId(0x600300d4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int GroupedEntityLocation([In] int representativeEntityLocation, [In] int entRank);
        [DispId(0x600300d5), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int GroupedEntityStation([In] int entityLocation, [In] int rank);
        [DispId(0x600300d6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int GroupedEntitySequence([In] int entityLocation, [In] int rank);
        /// <summary>
        /// Queue number first, rank second, as in QueuedEntityStation and QueuedEntitySequence.
        /// </summary>
        [DispId(0x600300d7), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int QueuedEntitySequenceIndex([In] int queueNumber, [In] int rank);
        /// <summary>
        /// Takes rank first and queue number second, the reverse of the Queued methods around it.
        /// Both are ints, so a swapped call compiles but asks for a different slot: rank 1 of queue
        /// 4 is QueueEntityLocationAtRank(1, 4).
        /// </summary>
        [DispId(0x600300d8), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int QueueEntityLocationAtRank([In] int rank, [In] int queueNumber);
        [DispId(0x600300d9), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int QueuedEntityStation([In] int queueNumber, [In] int rank);
        [DispId(0x600300da), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int QueuedEntitySequence([In] int queueNumber, [In] int rank);
        /// <summary>
        /// Takes a set number and an index into the set; SetMemberIndex below goes the other way,
        /// from a member number to its index.
        /// </summary>
        [DispId(0x600300db), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int SetMember([In] int setNumber, [In] int setIndex);
        [DispId(0x600300dc), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int SetMemberIndex([In] int setNumber, [In] int memberNumber);
        /// <summary>
        /// Entity location first, then an int offset.
        /// </summary>
        [DispId(0x600300dd), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int SequenceStationOffset([In] int entityLocation, [In] int offset);
        /// <summary>
        /// The transporter-unit queries from here take transporter first and unit second, and
        /// return ints.
        /// </summary>
        [DispId(0x600300de), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int TransporterUnitSizeType([In] int transporterNumber, [In] int unitNumber);
        [DispId(0x600300df), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int TransporterUnitDestinationLink([In] int transporterNumber, [In] int unitNumber);
        [DispId(0x600300e0), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int TransporterUnitDestinationIntersection([In] int transporterNumber, [In] int unitNumber);
        [DispId(0x600300e1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int TransporterUnitDestinationZoneNumber([In] int transporterNumber, [In] int unitNumber);
        /// <summary>
        /// Order matters: begin intersection first, end intersection second.
        /// </summary>
        [DispId(0x600300e2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int LinkConnectingBetweenIntersections([In] int beginIntersectionNumber, [In] int endIntersectionNumber);
        /// <summary>
        /// Location of a transporter unit as an int; TransporterLinkLocation and
        /// TransporterUnitZoneLocation are separate calls with the same keys.
        /// </summary>
        [DispId(0x600300e3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int TransporterLocation([In] int transporterNumber, [In] int unitNumber);
        [DispId(0x600300e4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int TransporterLinkLocation([In] int transporterNumber, [In] int unitNumber);
        [DispId(0x600300e5), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int TransporterUnitZoneLocation([In] int transporterNumber, [In] int unitNumber);
        [DispId(0x600300e6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int TransporterUnitSize([In] int transporterNumber, [In] int unitNumber);
        /// <summary>
        /// Sums one attribute over a group keyed by entity location; QueuedEntityAttributesSum
        /// below does the same keyed by queue number.
        /// </summary>
        [DispId(0x600300e7), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double GroupedEntityAttributesSum([In] int entityLocation, [In] int attributeNumber);
        [DispId(0x600300e8), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double QueuedEntityAttributesSum([In] int queueNumber, [In] int attributeNumber);
        /// <summary>
        /// The frequency category readers all take frequency then category as ints and return
        /// doubles.
        /// </summary>
        [DispId(0x600300e9), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double FrequencyCategoryAverage([In] int frequencyNumber, [In] int category);
        /// <summary>
        /// The count arrives as a double and needs a cast for int use.
        /// </summary>
        [DispId(0x600300ea), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double FrequencyCategoryCount([In] int frequencyNumber, [In] int category);
        [DispId(0x600300eb), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double FrequencyTimeInCategory([In] int frequencyNumber, [In] int category);
        /// <summary>
        /// Zone timings for one unit as doubles, taking transporter then unit.
        /// </summary>
        [DispId(0x600300ec), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double TransporterUnitZoneArrivalTime([In] int transporterNumber, [In] int unitNumber);
        [DispId(0x600300ed), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double TransporterUnitTimeWaitingInZone([In] int transporterNumber, [In] int unitNumber);
        /// <summary>
        /// Returns a double, whereas the other location queries return ints; the conveyor number
        /// comes first and the entity location second.
        /// </summary>
        [DispId(0x600300ee), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double ConveyorEntityLocation([In] int conveyorNumber, [In] int entityLocation);
        /// <summary>
        /// The formula text goes out as a BSTR and the result comes back as a double; any failing
        /// HRESULT from the evaluation surfaces as an exception.
        /// </summary>
        [DispId(0x600300ef), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double StringEvaluateFormula([In, MarshalAs(UnmanagedType.BStr)] string formulaString);
        /// <summary>
        /// The argument order is transporter, station, unit, which differs from the
        /// transporter-then-unit order of the TransporterUnit methods. All three are ints, so a
        /// misordered call compiles.
        /// </summary>
        [DispId(0x600300f0), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int EntityDistanceToTransporter([In] int transporterNumber, [In] int stationNumber, [In] int unitNumber);
        /// <summary>
        /// Distance set, start station, end station, all ints.
        /// </summary>
        [DispId(0x600300f1), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int DistanceSetValue([In] int distanceSetNumber, [In] int startStationNumber, [In] int endStationNumber);
        /// <summary>
        /// Network number first, then the begin and end intersections.
        /// </summary>
        [DispId(0x600300f2), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int NetworkDistance([In] int networkNumber, [In] int beginIntersectionNumber, [In] int endIntersectionNumber);
        /// <summary>
        /// Same argument order as NetworkDistance, with the destination last.
        /// </summary>
        [DispId(0x600300f3), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int NetworkNextTravelIntersection([In] int networkNumber, [In] int beginIntersectionNumber, [In] int destinationIntersectionNumber);
        /// <summary>
        /// Segment set first, then the start and end stations.
        /// </summary>
        [DispId(0x600300f4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int SegmentLength([In] int segmentSet, [In] int startStation, [In] int endStation);
        /// <summary>
        /// Both indices are optional and default to 0, so SymbolNumber("Q") sends the same three
        /// arguments as SymbolNumber("Q", 0, 0). The symbol text travels as a BSTR.
        /// </summary>
        [DispId(0x600300f5), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int SymbolNumber([In, MarshalAs(UnmanagedType.BStr)] string symbolString, [In] int index1 = 0, [In] int index2 = 0);
        /// <summary>
        /// Four ints in the order entity location, attribute number, first index, second index.
        /// Unlike SymbolNumber, none has a default.
        /// </summary>
        [DispId(0x600300f6), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double AttributeValue([In] int entityLocation, [In] int attributeNumber, [In] int index1, [In] int index2);
        /// <summary>
        /// Takes an expression instance number and then two indices; ExpressionValue above takes
        /// only the number.
        /// </summary>
        [DispId(0x600300f7), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double ExpressionValueWithIndices([In] int expressionInstanceNumber, [In] int index1, [In] int index2);
        /// <summary>
        /// Takes a variable number and two indices, and returns a double.
        /// </summary>
        [DispId(0x600300f8), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double VariableValue([In] int variableNumber, [In] int index1, [In] int index2);
        /// <summary>
        /// Entity location, rank, attribute number: three ints in that order.
        /// </summary>
        [DispId(0x600300f9), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double GroupedEntityAttribute([In] int entityLocation, [In] int rank, [In] int attributeNumber);
        /// <summary>
        /// Queue number, rank, attribute number; this mirrors GroupedEntityAttribute with a queue
        /// in place of the entity.
        /// </summary>
        [DispId(0x600300fa), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double QueuedEntityAttribute([In] int queueNumber, [In] int rank, [In] int attributeNumber);
        /// <summary>
        /// whichLimit is a raw int; no enum here names its values.
        /// </summary>
        [DispId(0x600300fb), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double FrequencyCategoryLimit([In] int frequencyNumber, [In] int category, [In] int whichLimit);
        /// <summary>
        /// The construct type is an smSimanConstructType enum, passed to COM as its underlying
        /// integer. The returned BSTR becomes a managed string, or null if the COM side returns a
        /// null BSTR.
        /// </summary>
        [DispId(0x600300fc), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)][return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string ConstructString([In] smSimanConstructType constructType, [In] int constructNumber, [In] int index);
        /// <summary>
        /// The PS samplers from here to SampleWeibullPS take a parameter set number and then a
        /// random stream, and return a double.
        /// </summary>
        [DispId(0x600300fd), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleContinuousEmpiricalPS([In] int parameterSet, [In] int randomStream);
        /// <summary>
        /// The only PS sampler without a parameter set: it takes just the stream.
        /// </summary>
        [DispId(0x600300fe), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleRandomPS([In] int randomStream);
        [DispId(0x600300ff), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleBetaPS([In] int parameterSet, [In] int randomStream);
        [DispId(0x60030100), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleDiscreteEmpiricalPS([In] int parameterSet, [In] int randomStream);
        [DispId(0x60030101), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleErlangPS([In] int parameterSet, [In] int randomStream);
        [DispId(0x60030102), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleExponentialPS([In] int parameterSet, [In] int randomStream);
        [DispId(0x60030103), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleGammaPS([In] int parameterSet, [In] int randomStream);
        /// <summary>
        /// Poisson samples come back as doubles like the rest; cast to int where a count is needed.
        /// </summary>
        [DispId(0x60030104), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SamplePoissonPS([In] int parameterSet, [In] int randomStream);
        [DispId(0x60030105), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleJohnsonPS([In] int parameterSet, [In] int randomStream);
        [DispId(0x60030106), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleLognormalPS([In] int parameterSet, [In] int randomStream);
        [DispId(0x60030107), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleNormalPS([In] int parameterSet, [In] int randomStream);
        [DispId(0x60030108), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleTriangularPS([In] int parameterSet, [In] int randomStream);
        [DispId(0x60030109), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleUniformPS([In] int parameterSet, [In] int randomStream);
        [DispId(0x6003010a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleWeibullPS([In] int parameterSet, [In] int randomStream);
        /// <summary>
        /// The direct-argument samplers from here to SampleJohnson take their distribution values
        /// first and the random stream last.
        /// </summary>
        [DispId(0x6003010b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleExponential([In] double mean, [In] int randomStream);
        [DispId(0x6003010c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SamplePoisson([In] double mean, [In] int randomStream);
        /// <summary>
        /// The values array goes out as a VARIANT, and its length is passed separately in
        /// numberOfValues; the managed side does not check the two against each other.
        /// </summary>
        [DispId(0x6003010d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleContinuousEmpirical([In, MarshalAs(UnmanagedType.Struct)] object arrayOfValues, [In] int numberOfValues, [In] int randomStream);
        /// <summary>
        /// Same argument layout as SampleContinuousEmpirical.
        /// </summary>
        [DispId(0x6003010e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleDiscreteEmpirical([In, MarshalAs(UnmanagedType.Struct)] object arrayOfValues, [In] int numberOfValues, [In] int randomStream);
        /// <summary>
        /// Mean as a double, then an int k, then the stream.
        /// </summary>
        [DispId(0x6003010f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleErlang([In] double mean, [In] int k, [In] int randomStream);
        [DispId(0x60030110), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleBeta([In] double alpha1, [In] double alpha2, [In] int randomStream);
        /// <summary>
        /// Takes beta before alpha, as SampleWeibull does; both are doubles, so swapping them
        /// compiles.
        /// </summary>
        [DispId(0x60030111), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleGamma([In] double beta, [In] double alpha, [In] int randomStream);
        [DispId(0x60030112), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleLognormal([In] double mean, [In] double standardDeviation, [In] int randomStream);
        /// <summary>
        /// Minimum before maximum, then the stream.
        /// </summary>
        [DispId(0x60030113), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleUniform([In] double minimum, [In] double maximum, [In] int randomStream);
        [DispId(0x60030114), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleWeibull([In] double beta, [In] double alpha, [In] int randomStream);
        [DispId(0x60030115), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleNormal([In] double mean, [In] double standardDeviation, [In] int randomStream);
        /// <summary>
        /// Minimum, mode, maximum, then the stream; this declaration does not check the order of
        /// the three doubles.
        /// </summary>
        [DispId(0x60030116), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleTriangular([In] double minimum, [In] double mode, [In] double maximum, [In] int randomStream);
        /// <summary>
        /// Four doubles and then the stream, five arguments in all.
        /// </summary>
        [DispId(0x60030117), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SampleJohnson([In] double gamma, [In] double delta, [In] double lambda, [In] double xi, [In] int randomStream);
        /// <summary>
        /// Write-only: no getter exists at this DispId, so this class cannot read the initial value
        /// back.
        /// </summary>
        [DispId(0x60030118), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_InitialVariableArrayValue([In] int index, [In] double value);
        /// <summary>
        /// Write-only integer setter; set_InitialResourceCapacityFractional further down takes a
        /// double.
        /// </summary>
        [DispId(0x60030119), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_InitialResourceCapacity([In] int resourceNumber, [In] int capacity);
        /// <summary>
        /// FHidden hides this method from type library browsers, but it stays callable. It fills
        /// three BSTR strings and eight ints through out parameters, so a C# call must supply all
        /// eleven, using out _ for any it does not need.
        /// </summary>
        [DispId(0x60030120), TypeLibFunc(TypeLibFuncFlags.FHidden), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void VariableInformation([In] int variableNumber, [MarshalAs(UnmanagedType.BStr)] out string Name, [MarshalAs(UnmanagedType.BStr)] out string categoryName, [MarshalAs(UnmanagedType.BStr)] out string responseCategoryName, out int clearOption, out int startingVariableIndex, out int endingVariableIndex, out int numDimensions, out int firstLowerLimit, out int firstUpperLimit, out int secondLowerLimit, out int secondUpperLimit);
        /// <summary>
        /// Cost readers for one resource, returning doubles; ResourceIdleCost and ResourceUsageCost
        /// follow with the same argument.
        /// </summary>
        [DispId(0x60030121), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double ResourceBusyCost([In] int resourceNumber);
        [DispId(0x60030187), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double ResourceIdleCost([In] int resourceNumber);
        [DispId(0x60030188), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double ResourceUsageCost([In] int resourceNumber);
        /// <summary>
        /// Each of these four conversions takes one double duration and returns a double; the
        /// arithmetic happens in the COM object, not here.
        /// </summary>
        [DispId(0x60030122), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SecondsToBaseTime([In] double timeDurationInSeconds);
        [DispId(0x60030123), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double MinutesToBaseTime([In] double timeDurationInMinutes);
        [DispId(0x60030124), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double HoursToBaseTime([In] double timeDurationInHours);
        [DispId(0x60030125), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double DaysToBaseTime([In] double timeDurationInDays);
        /// <summary>
        /// Returns the current value of one schedule as a double.
        /// </summary>
        [DispId(0x60030126), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double ScheduleCurrentValue([In] int scheduleNumber);
        /// <summary>
        /// Returns the total quantity seized for one resource as a double.
        /// </summary>
        [DispId(0x60030127), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double ResourceTotalQuantitySeized([In] int resourceNumber);
        /// <summary>
        /// Group type of an entity location as a raw int.
        /// </summary>
        [DispId(0x60030128), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int GroupType([In] int entityLocation);
        /// <summary>
        /// Returns instantaneous utilization for one resource as a double.
        /// </summary>
        [DispId(0x60030129), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double ResourceInstantaneousUtilization([In] int resourceNumber);
        /// <summary>
        /// The per-entity time and cost readers from here take one entity location and return a
        /// double; EntitySerialNumber is the int exception.
        /// </summary>
        [DispId(0x6003012a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityCreationTime([In] int entityLocation);
        [DispId(0x6003012b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int EntitySerialNumber([In] int entityLocation);
        /// <summary>
        /// The eleven readers from here to EntityWaitTime line up one to one, in the same order,
        /// with the Difference readers that follow them.
        /// </summary>
        [DispId(0x6003012c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityNonValueAddedCost([In] int entityLocation);
        [DispId(0x6003012d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityNonValueAddedTime([In] int entityLocation);
        [DispId(0x6003012e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityOtherCost([In] int entityLocation);
        [DispId(0x6003012f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityOtherTime([In] int entityLocation);
        [DispId(0x60030130), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityStartTime([In] int entityLocation);
        [DispId(0x60030131), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityTransferCost([In] int entityLocation);
        [DispId(0x60030132), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityTransferTime([In] int entityLocation);
        [DispId(0x60030133), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityValueAddedCost([In] int entityLocation);
        [DispId(0x60030134), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityValueAddedTime([In] int entityLocation);
        [DispId(0x60030135), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityWaitCost([In] int entityLocation);
        [DispId(0x60030136), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityWaitTime([In] int entityLocation);
        /// <summary>
        /// Difference counterparts of the eleven readers above, in the same order and keyed by the
        /// same entity location.
        /// </summary>
        [DispId(0x60030137), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityNonValueAddedCostDifference([In] int entityLocation);
        [DispId(0x60030138), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityNonValueAddedTimeDifference([In] int entityLocation);
        [DispId(0x60030139), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityOtherCostDifference([In] int entityLocation);
        [DispId(0x6003013a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityOtherTimeDifference([In] int entityLocation);
        [DispId(0x6003013b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityStartTimeDifference([In] int entityLocation);
        [DispId(0x6003013c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityTransferCostDifference([In] int entityLocation);
        [DispId(0x6003013d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityTransferTimeDifference([In] int entityLocation);
        [DispId(0x6003013e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityValueAddedCostDifference([In] int entityLocation);
        [DispId(0x6003013f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityValueAddedTimeDifference([In] int entityLocation);
        [DispId(0x60030140), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityWaitCostDifference([In] int entityLocation);
        [DispId(0x60030141), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntityWaitTimeDifference([In] int entityLocation);
        /// <summary>
        /// An entity's current and planned stations come from two separate int queries.
        /// </summary>
        [DispId(0x60030142), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int EntityCurrentStation([In] int entityLocation);
        [DispId(0x60030143), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int EntityPlannedStation([In] int entityLocation);
        /// <summary>
        /// Initial per-type values keyed by entity type. All return doubles except
        /// InitialEntityPicture, which returns an int.
        /// </summary>
        [DispId(0x60030144), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double InitialEntityHoldCostRate([In] int entityType);
        [DispId(0x60030145), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double InitialEntityNonValueAddedCost([In] int entityType);
        [DispId(0x60030146), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double InitialEntityOtherCost([In] int entityType);
        /// <summary>
        /// Int picture value, matching the int that EntitySetPicture writes.
        /// </summary>
        [DispId(0x60030147), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int InitialEntityPicture([In] int entityType);
        [DispId(0x60030148), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double InitialEntityTransferCost([In] int entityType);
        [DispId(0x60030149), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double InitialEntityValueAddedCost([In] int entityType);
        [DispId(0x6003014a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double InitialEntityWaitCost([In] int entityType);
        /// <summary>
        /// Parameterless cost totals from here to SystemTotalCost, each a fresh COM call returning
        /// a double.
        /// </summary>
        [DispId(0x6003014b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntitiesValueAddedCost();
        [DispId(0x6003014c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntitiesNonValueAddedCost();
        [DispId(0x6003014d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntitiesWaitCost();
        [DispId(0x6003014e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntitiesTransferCost();
        [DispId(0x6003014f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntitiesOtherCost();
        [DispId(0x60030150), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double EntitiesTotalCost();
        /// <summary>
        /// The resource totals mirror the per-resource cost readers above, without a resource
        /// number.
        /// </summary>
        [DispId(0x60030151), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double ResourcesUsageCost();
        [DispId(0x60030152), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double ResourcesBusyCost();
        [DispId(0x60030153), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double ResourcesIdleCost();
        [DispId(0x60030154), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double ResourcesTotalCost();
        [DispId(0x60030155), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double SystemTotalCost();
        /// <summary>
        /// Parameterless int count.
        /// </summary>
        [DispId(0x60030156), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int EntitiesNumberRecorded();
        /// <summary>
        /// Time since the last clear as a double; StatisticsClearAll is the parameterless clear in
        /// this class.
        /// </summary>
        [DispId(0x60030157), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double TimeSinceLastClear();
        /// <summary>
        /// The in, out and active counts per entity type are each an int.
        /// </summary>
        [DispId(0x60030158), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int EntitiesNumberInOfType([In] int entityType);
        [DispId(0x60030159), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int EntitiesNumberOutOfType([In] int entityType);
        [DispId(0x6003015a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int EntitiesNumberOfActiveOfType([In] int entityType);
        /// <summary>
        /// The station readers take a station number: six times followed by six costs, each in the
        /// order value added, non-value added, wait, transfer, other, total.
        /// </summary>
        [DispId(0x6003015b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double StationValueAddedTime([In] int stationNumber);
        [DispId(0x6003015c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double StationNonValueAddedTime([In] int stationNumber);
        [DispId(0x6003015d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double StationWaitTime([In] int stationNumber);
        [DispId(0x6003015e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double StationTransferTime([In] int stationNumber);
        [DispId(0x6003015f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double StationOtherTime([In] int stationNumber);
        [DispId(0x60030160), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double StationTotalTime([In] int stationNumber);
        [DispId(0x60030161), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double StationValueAddedCost([In] int stationNumber);
        [DispId(0x60030162), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double StationNonValueAddedCost([In] int stationNumber);
        [DispId(0x60030163), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double StationWaitCost([In] int stationNumber);
        [DispId(0x60030164), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double StationTransferCost([In] int stationNumber);
        [DispId(0x60030165), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double StationOtherCost([In] int stationNumber);
        [DispId(0x60030166), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double StationTotalCost([In] int stationNumber);
        /// <summary>
        /// The area readers repeat the station set in the same order, keyed by area number.
        /// </summary>
        [DispId(0x60030167), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double AreaValueAddedTime([In] int areaNumber);
        [DispId(0x60030168), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double AreaNonValueAddedTime([In] int areaNumber);
        [DispId(0x60030169), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double AreaWaitTime([In] int areaNumber);
        [DispId(0x6003016a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double AreaTransferTime([In] int areaNumber);
        [DispId(0x6003016b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double AreaOtherTime([In] int areaNumber);
        [DispId(0x6003016c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double AreaTotalTime([In] int areaNumber);
        [DispId(0x6003016d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double AreaValueAddedCost([In] int areaNumber);
        [DispId(0x6003016e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double AreaNonValueAddedCost([In] int areaNumber);
        [DispId(0x6003016f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double AreaWaitCost([In] int areaNumber);
        [DispId(0x60030170), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double AreaTransferCost([In] int areaNumber);
        [DispId(0x60030171), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double AreaOtherCost([In] int areaNumber);
        [DispId(0x60030172), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double AreaTotalCost([In] int areaNumber);
        /// <summary>
        /// Order counts as ints, first in total and then per entity type.
        /// </summary>
        [DispId(0x60030173), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int MfgOrdersNumberReleased();
        [DispId(0x60030174), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int MfgOrdersNumberGoodCompleted();
        [DispId(0x60030175), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int MfgOrdersNumberBadCompleted();
        [DispId(0x60030176), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int MfgOrdersNumberReleasedOfType([In] int entityType);
        [DispId(0x60030177), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int MfgOrdersNumberGoodCompletedOfType([In] int entityType);
        [DispId(0x60030178), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int MfgOrdersNumberBadCompletedOfType([In] int entityType);
        /// <summary>
        /// Operation parameter number first and entity location second, unlike most entity methods,
        /// which take the location first.
        /// </summary>
        [DispId(0x60030179), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double OperationParameterValue([In] int opParameterNumber, [In] int entityLocation);
        /// <summary>
        /// The calendar readers from here to CalendarWeek each convert one double elapsed time into
        /// an int component, one COM call per component, so reading year, month and day takes three
        /// calls.
        /// </summary>
        [DispId(0x6003017a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int CalendarYear([In] double elapsedTimeValue);
        [DispId(0x6003017b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int CalendarMonth([In] double elapsedTimeValue);
        [DispId(0x6003017c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int CalendarDayOfYear([In] double elapsedTimeValue);
        [DispId(0x6003017d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int CalendarDayOfMonth([In] double elapsedTimeValue);
        [DispId(0x6003017e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int CalendarDayOfWeek([In] double elapsedTimeValue);
        [DispId(0x6003017f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int CalendarHour([In] double elapsedTimeValue);
        [DispId(0x60030180), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int CalendarMinute([In] double elapsedTimeValue);
        [DispId(0x60030181), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int CalendarSecond([In] double elapsedTimeValue);
        [DispId(0x60030182), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int CalendarWeek([In] double elapsedTimeValue);
        /// <summary>
        /// The reverse direction: three ints, year, month and day in that order, returning a double
        /// time.
        /// </summary>
        [DispId(0x60030183), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double CalendarDateToBaseTime([In] int year, [In] int month, [In] int day);
        /// <summary>
        /// The material readers from here take one material number and return a double.
        /// </summary>
        [DispId(0x60030184), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double MaterialQuantityOnOrder([In] int materialNumber);
        [DispId(0x60030185), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double MaterialQuantityOnHand([In] int materialNumber);
        [DispId(0x60030186), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double MaterialQuantityRequiredForNotReleased([In] int materialNumber);
        [DispId(0x60030189), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double MaterialQuantityRequiredForReleased([In] int materialNumber);
        /// <summary>
        /// Fractional capacity reader. Its setter shares this DispId, while get_ResourceCapacity is
        /// a separate integer member.
        /// </summary>
        [DispId(0x6003018a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_ResourceCapacityFractional([In] int resourceNumber);
        [DispId(0x6003018a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_ResourceCapacityFractional([In] int resourceNumber, [In] double capacity);
        /// <summary>
        /// Double busy count, the fractional twin of ResourceNumberBusy.
        /// </summary>
        [DispId(0x6003018b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern double ResourceNumberBusyFractional([In] int resourceNumber);
        /// <summary>
        /// Write-only initial fractional capacity; no matching getter exists.
        /// </summary>
        [DispId(0x6003018c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_InitialResourceCapacityFractional([In] int resourceNumber, [In] double capacity);
        /// <summary>
        /// The lower-case name stands as written. The setter below shares its DispId and takes the
        /// new value in a parameter named Type.
        /// </summary>
        [DispId(0x6003018d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern int get_entityType([In] int entityLocation);
        [DispId(0x6003018d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_entityType([In] int entityLocation, [In] int Type);
        /// <summary>
        /// Hold cost rate per entity location, read and written through one DispId.
        /// </summary>
        [DispId(0x6003018e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_EntityHoldCostRate([In] int entityLocation);
        [DispId(0x6003018e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_EntityHoldCostRate([In] int entityLocation, [In] double rate);
        /// <summary>
        /// Tank capacity and level each have a getter and setter sharing a DispId; the net rate and
        /// the added and removed quantities below are read-only.
        /// </summary>
        [DispId(0x60030190), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_TankCapacity([In] int tankNumber);
        [DispId(0x60030190), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_TankCapacity([In] int tankNumber, [In] double capacity);
        [DispId(0x60030191), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_TankLevel([In] int tankNumber);
        [DispId(0x60030191), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_TankLevel([In] int tankNumber, [In] double level);
        /// <summary>
        /// Read-only: no setter exists for the net rate.
        /// </summary>
        [DispId(0x60030192), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_TankNetRate([In] int tankNumber);
        [DispId(0x60030193), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_TankQtyAdded([In] int tankNumber);
        [DispId(0x60030194), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_TankQtyRemoved([In] int tankNumber);
        /// <summary>
        /// The maximum rate is the only regulator value this class can write; state, rate,
        /// quantities and tank are read-only.
        /// </summary>
        [DispId(0x60030195), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_RegulatorMaxRate([In] int regulatorNumber);
        [DispId(0x60030195), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_RegulatorMaxRate([In] int regulatorNumber, [In] double rate);
        /// <summary>
        /// State as a raw int.
        /// </summary>
        [DispId(0x60030196), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern int get_RegulatorState([In] int regulatorNumber);
        [DispId(0x60030197), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_RegulatorRate([In] int regulatorNumber);
        [DispId(0x60030198), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_RegulatorQtyAdded([In] int regulatorNumber);
        [DispId(0x60030199), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_RegulatorQtyRemoved([In] int regulatorNumber);
        /// <summary>
        /// Returns an int tank number for one regulator.
        /// </summary>
        [DispId(0x6003019a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern int get_RegulatorTank([In] int regulatorNumber);
        /// <summary>
        /// Sensor location reader; its setter, set_SensorLocation, appears later in the class but
        /// uses this same DispId.
        /// </summary>
        [DispId(0x6003019c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_SensorLocation([In] int sensorID);
        /// <summary>
        /// The sensor state reader and setter share a DispId; the state is a raw int.
        /// </summary>
        [DispId(0x6003019d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern int get_SensorState([In] int sensorID);
        [DispId(0x6003019d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_SensorState([In] int sensorID, [In] int State);
        /// <summary>
        /// Read-only int tank number for a sensor.
        /// </summary>
        [DispId(0x6003019e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern int get_SensorTank([In] int sensorID);
        /// <summary>
        /// Returns an int rather than a bool, unlike get_EntityLocationIsValid.
        /// </summary>
        [DispId(0x6003019f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern int get_SensorIsCovered([In] int sensorID);
        /// <summary>
        /// Source regulator first and destination regulator second, returning a double rate.
        /// </summary>
        [DispId(0x60030200), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern double get_FlowRate([In] int numSrcReg, [In] int numDestReg);
        /// <summary>
        /// Returns a bool marshaled from the COM side's boolean. Checking it and then using the
        /// location are separate COM calls, so the answer reflects the moment of the check.
        /// </summary>
        [DispId(0x60030202), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern bool get_EntityLocationIsValid([In] int entityLocation);
        /// <summary>
        /// Paired with get_SensorLocation above through the shared DispId, despite the distance
        /// between them; the double location is sent unchanged.
        /// </summary>
        [DispId(0x6003019c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_SensorLocation([In] int sensorID, [In] double location);
        /// <summary>
        /// Returns the value as an object unmarshaled from a VARIANT. VariableDataType below
        /// reports its type as an smDataType, which helps pick the right cast.
        /// </summary>
        [DispId(0x60030203), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName][return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object get_VariableArrayValueAsVariant([In] int variableNumber);
        /// <summary>
        /// Writes an object marshaled as a VARIANT, so a managed int, double or string is converted
        /// to the matching VARIANT type before the call.
        /// </summary>
        [DispId(0x60030203), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_VariableArrayValueAsVariant([In] int variableNumber, [In, MarshalAs(UnmanagedType.Struct)] object value);
        /// <summary>
        /// Object-valued counterpart of ExpressionValue.
        /// </summary>
        [DispId(0x60030204), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)][return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object ExpressionValueAsVariant([In] int expressionNumber);
        /// <summary>
        /// Returns an smDataType enum value for one variable number.
        /// </summary>
        [DispId(0x60030205), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern smDataType VariableDataType([In] int variableNumber);
        /// <summary>
        /// Write-only object setter for an initial value; set_InitialVariableArrayValue above takes
        /// a double instead.
        /// </summary>
        [DispId(0x60030206), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_InitialVariableArrayValueAsVariant([In] int index, [In, MarshalAs(UnmanagedType.Struct)] object value);
        /// <summary>
        /// Object-valued attribute access through a getter and setter that share a DispId;
        /// AttributeDataType below gives the type for an attribute number.
        /// </summary>
        [DispId(0x60030207), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName][return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object get_EntityAttributeAsVariant([In] int entityLocation, [In] int attributeNumber);
        [DispId(0x60030207), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        public virtual extern void set_EntityAttributeAsVariant([In] int entityLocation, [In] int attributeNumber, [In, MarshalAs(UnmanagedType.Struct)] object value);
        /// <summary>
        /// Same keys as GroupedEntityAttribute, returning an object.
        /// </summary>
        [DispId(0x60030208), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)][return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object GroupedEntityAttributeAsVariant([In] int entityLocation, [In] int rank, [In] int attributeNumber);
        /// <summary>
        /// Same keys as QueuedEntityAttribute, returning an object.
        /// </summary>
        [DispId(0x60030209), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)][return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object QueuedEntityAttributeAsVariant([In] int queueNumber, [In] int rank, [In] int attributeNumber);
        /// <summary>
        /// Takes only an attribute number and no entity, so the reported type depends on the
        /// attribute alone.
        /// </summary>
        [DispId(0x6003020a), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern smDataType AttributeDataType([In] int attributeNumber);
        /// <summary>
        /// The variable force calls take a variable number, and this one also takes an object
        /// marshaled as a VARIANT; VariableRemoveForce and VariableIsForced use the same number.
        /// </summary>
        [DispId(0x6003020b), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void VariableSetForce([In] int variableNumber, [In, MarshalAs(UnmanagedType.Struct)] object forcedValue);
        [DispId(0x6003020c), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void VariableRemoveForce([In] int variableNumber);
        /// <summary>
        /// Bool query; setting and removing a force happen through the two calls above.
        /// </summary>
        [DispId(0x6003020d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool VariableIsForced([In] int variableNumber);
        /// <summary>
        /// Expression forcing mirrors the variable forcing calls above: set, remove, query.
        /// </summary>
        [DispId(0x6003020e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ExpressionSetForce([In] int expressionNumber, [In, MarshalAs(UnmanagedType.Struct)] object forcedValue);
        [DispId(0x6003020f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void ExpressionRemoveForce([In] int expressionNumber);
        [DispId(0x60030210), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern bool ExpressionIsForced([In] int expressionNumber);
        /// <summary>
        /// Takes an array name as a BSTR and returns an int; UBoundCol below takes the same name.
        /// </summary>
        [DispId(0x60030211), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int UBoundRow([In, MarshalAs(UnmanagedType.BStr)] string ArrayName);
        /// <summary>
        /// Column counterpart of UBoundRow, with the same BSTR argument.
        /// </summary>
        [DispId(0x60030212), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int UBoundCol([In, MarshalAs(UnmanagedType.BStr)] string ArrayName);
    }
}
