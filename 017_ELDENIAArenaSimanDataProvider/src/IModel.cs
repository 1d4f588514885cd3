/*
 * Declares the managed binding for a COM dual interface, identified by its GUID, through which
 * callers reach a simulation model object. It covers file actions, run control, run settings,
 * statistics switches and collections of model elements. No member has a managed body: each call
 * goes through the runtime callable wrapper, either by vtable slot in declaration order or by the
 * dispatch id in its attribute. Accessors repeat their property's id, strings cross as BSTRs, and
 * element collections come back either as interfaces of this namespace or as plain object. Member
 * order and ids must therefore match the native type library exactly.
 */
namespace ELDENIA.Arena.SimanDataProvider {
    using System;
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// ComImport means the runtime never builds a managed implementation. Instances only arise by
    /// casting a COM object, and that cast runs QueryInterface for this GUID. An object that
    /// doesn't answer to the GUID makes the cast throw InvalidCastException, so the GUID must stay
    /// byte-for-byte as registered.
    /// </summary>
    [ComImport()]
    [Guid("8D07D955-CC9C-11CF-ABE1-F1615BB39860")]
    [TypeLibType((System.Int16)4160)]
    [DefaultMember("Name")]
    public interface IModel {

        /// <summary>
        /// Each accessor repeats its property's dispatch id, as on every property here. A getter
        /// and setter with different ids would bind to different native members under late binding.
        /// </summary>
        [DispId(1610743808)]
        IArenaApp Application {
            [DispId(1610743808)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// Returned already typed as IModels, so no cast is needed. This contrasts with the many
        /// members below that come back as plain object.
        /// </summary>
        [DispId(1610743809)]
        IModels Parent {
            [DispId(1610743809)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// Like every void method here, Save reports nothing on success. A failing HRESULT from the
        /// native side is turned into a thrown exception, usually COMException, not a return value.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743810)]
        void Save();
		
        /// <summary>
        /// The path is marked In and sent as a BSTR, so nothing is copied back. A null string
        /// arrives natively as a null BSTR, and what the model does with that depends on the native
        /// code.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743811)]
        void SaveAs([In, MarshalAs(UnmanagedType.BStr)] string pathname);

        /// <summary>
        /// Whatever Close does natively, the managed wrapper in the caller's variable stays alive
        /// until it is released or collected. Later calls through it reach whatever state the
        /// native object is left in.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743812)]
        void Close();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743813)]
        void Activate();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743814)]
        void Print();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743815)]
        void PrintOut();

        /// <summary>
        /// MarshalAs Interface on an object-typed return hands back the raw COM pointer wrapped as
        /// an object. Callers must cast it to a matching imported interface or use late binding
        /// before calling anything on it. The same applies to every object-typed property below.
        /// </summary>
        [DispId(1610743816)]
        object ActiveView {
            [DispId(1610743816)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(1610743817)]
        object NamedViews {
            [DispId(1610743817)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// ComAliasName is metadata only and records the type-library name of the enum. The value
        /// still crosses as a plain enum, so the smStateType member values must match the native
        /// ones.
        /// </summary>
        [DispId(1610743818)]
        [ComAliasName("Arena.smStateType")]
        smStateType State {
            [DispId(1610743818)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: ComAliasName("Arena.smStateType")]
            get;
        }

        /// <summary>
        /// A C# default value is compiled into each caller. Changing smGoWait here affects only
        /// callers that are recompiled, while older binaries keep passing the value they were built
        /// with.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743819)]
        void Go([In] smGoType goType = smGoType.smGoWait); // Has an optional arg

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743820)]
        void End();

        /// <summary>
        /// Same pattern as Go: the enum goes by value, and the default is baked into callers at
        /// compile time.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743821)]
        void FastForward([In] smGoType goType = smGoType.smGoWait); // Has an optional arg

        /// <summary>
        /// Step through IncreaseSpeed take no arguments and return nothing. Their effect can only
        /// be seen through other members, such as the State or RunSpeed getters.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743822)]
        void Step();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743823)]
        void StartOver();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743824)]
        void Pause();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743825)]
        void DecreaseSpeed();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743826)]
        void IncreaseSpeed();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743827)]
        void ViewResults();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743828)]
        void ViewSIMAN();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743829)]
        void WriteSIMAN();

        /// <summary>
        /// The name is split across two lines, but it is still a single method named Check in this
        /// slot. The line break has no effect on binding or slot order.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743830)]
        void Check 
             ();

        /// <summary>
        /// The time is sent by value as a double. With no return value, a rejected value can only
        /// show up as a thrown HRESULT.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743831)]
        void BreakOnTime(
                [In] double time);

        /// <summary>
        /// For COM interop, bool marshals by default as a two-byte VARIANT_BOOL, not a Win32 BOOL.
        /// The native getter and setter must use that representation too, as with every bool
        /// property here.
        /// </summary>
        [DispId(1610743832)]
        bool QuietMode {
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610743832)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall)]
            [DispId(1610743832)]
            [param: In]
            set;
        }

        /// <summary>
        /// Name has DispId 0, the COM default-value id, matching the type's DefaultMember
        /// attribute. It is read-only: renaming is not possible through this interface.
        /// </summary>
        [DispId(0)]
        string Name {
            [DispId(0)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
        }

        /// <summary>
        /// FullName and Path only have getters, so through this interface they can change only as
        /// side effects of other calls such as SaveAs. The returned BSTR is copied into a managed
        /// string and freed by the marshaler.
        /// </summary>
        [DispId(1610743835)]
        string FullName {
            [DispId(1610743835)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
        }

        [DispId(1610743836)]
        string Path {
            [DispId(1610743836)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
        }

        /// <summary>
        /// Saved is read-only; it has no setter through which a caller could clear it.
        /// </summary>
        [DispId(1610743837)]
        bool Saved {
            [DispId(1610743837)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }

        /// <summary>
        /// RunSpeed is 1610743838 and BatchMode is 1610743840, so the ids skip a value. Every id
        /// here must be copied exactly from the type library, never recomputed by counting members.
        /// </summary>
        [DispId(1610743838)]
        double RunSpeed {
            [DispId(1610743838)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610743838)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610743840)]
        bool BatchMode {
            [DispId(1610743840)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610743840)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        /// <summary>
        /// Returned typed as ISIMAN, so callers can use it without casting.
        /// </summary>
        [DispId(1610743842)]
        ISIMAN SIMAN {
            [DispId(1610743842)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// Modules arrives as IModules; the typed collections here (modules, stations, distances,
        /// parking areas, submodels) need no cast.
        /// </summary>
        [DispId(1610743843)]
        IModules Modules {
            [DispId(1610743843)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// From here on, most element collections are plain object. Each needs a cast to a matching
        /// imported interface, or late binding, before use.
        /// </summary>
        [DispId(1610743844)]
        object Embeddeds {
            [DispId(1610743844)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(1610743845)]
        object Shapes {
            [DispId(1610743845)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(1610743846)]
        object Connections {
            [DispId(1610743846)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// Stations is one of the few element collections returned with a concrete interface type.
        /// </summary>
        [DispId(1610743847)]
        IStations Stations {
            [DispId(1610743847)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(1610743848)]
        object Intersections {
            [DispId(1610743848)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(1610743849)]
        object Routes {
            [DispId(1610743849)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(1610743850)]
        object Segments {
            [DispId(1610743850)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// Distances is also typed (IDistances), unlike the neighbouring Routes, Segments and
        /// NetworkLinks.
        /// </summary>
        [DispId(1610743851)]
        IDistances Distances {
            [DispId(1610743851)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(1610743852)]
        object NetworkLinks {
            [DispId(1610743852)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(1610743853)]
        object Queues {
            [DispId(1610743853)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(1610743854)]
        object StorageAreas {
            [DispId(1610743854)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(1610743855)]
        object SeizeAreas {
            [DispId(1610743855)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// ParkingAreas is typed as IParkingAreas, while Queues, StorageAreas and SeizeAreas above
        /// are plain object.
        /// </summary>
        [DispId(1610743856)]
        IParkingAreas ParkingAreas {
            [DispId(1610743856)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(1610743857)]
        object EntityPictures {
            [DispId(1610743857)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(1610743858)]
        object ResourcePictures {
            [DispId(1610743858)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(1610743859)]
        object TransporterPictures {
            [DispId(1610743859)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(1610743860)]
        object GlobalPictures {
            [DispId(1610743860)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// The StatusVariables through StatusPlots group are all plain object with consecutive ids.
        /// They must be cast before use, like the other untyped collections.
        /// </summary>
        [DispId(1610743861)]
        object StatusVariables {
            [DispId(1610743861)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(1610743862)]
        object StatusClocks {
            [DispId(1610743862)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(1610743863)]
        object StatusDates {
            [DispId(1610743863)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(1610743864)]
        object StatusLevels {
            [DispId(1610743864)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(1610743865)]
        object StatusHistograms {
            [DispId(1610743865)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(1610743866)]
        object StatusPlots {
            [DispId(1610743866)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// All four strings are In BSTRs, passed positionally. C# named arguments are resolved to
        /// positions at compile time, so swapping parameter names here would silently swap the
        /// values callers send.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743867)]
        void ImportModules(
                [In, MarshalAs(UnmanagedType.BStr)] string specifier,
                [In, MarshalAs(UnmanagedType.BStr)] string location,
                [In, MarshalAs(UnmanagedType.BStr)] string table,
                [In, MarshalAs(UnmanagedType.BStr)] string extension);

        /// <summary>
        /// Same four strings as ImportModules, in the same order, followed by an smExportType enum
        /// passed by value as the fifth argument.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743868)]
        void ExportModules(
                [In, MarshalAs(UnmanagedType.BStr)] string specifier,
                [In, MarshalAs(UnmanagedType.BStr)] string location,
                [In, MarshalAs(UnmanagedType.BStr)] string table,
                [In, MarshalAs(UnmanagedType.BStr)] string extension,
                [In] smExportType exportType);

        /// <summary>
        /// Submodels and ContainingSubmodel are both returned typed, as ISubmodels and ISubmodel.
        /// </summary>
        [DispId(1610743869)]
        ISubmodels Submodels {
            [DispId(1610743869)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(1610743870)]
        ISubmodel ContainingSubmodel {
            [DispId(1610743870)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// Show takes no arguments and returns nothing; a failure surfaces only as an exception.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743871)]
        void Show();

        /// <summary>
        /// TypeLibFunc 64 is TypeLibFuncFlags.FHidden, which hides the accessors from type-library
        /// browsers. It doesn't stop calls: both accessors bind and run like any other.
        /// </summary>
        [DispId(1610743872)]
        string ExternalRef {
            [TypeLibFunc((System.Int16)64)]
            [DispId(1610743872)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [TypeLibFunc((System.Int16)64)]
            [DispId(1610743872)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// The report name is sent as an In BSTR; whether an unknown name is rejected is decided
        /// natively.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610743874)]
        void ShowReport(
                [In, MarshalAs(UnmanagedType.BStr)] string reportName);

        /// <summary>
        /// From here the ids step by two, for example 1610743875, 1610743877, 1610743879. The odd
        /// values in between are not used by this interface and must not be filled in.
        /// </summary>
        [DispId(1610743875)]
        bool PauseBetweenReplications {
            [DispId(1610743875)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610743875)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610743877)]
        bool RunInFullScreenMode {
            [DispId(1610743877)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610743877)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        /// <summary>
        /// Each statistics switch is an independent bool property with its own id. Setting one does
        /// not touch the others.
        /// </summary>
        [DispId(1610743879)]
        bool CostingStatistics {
            [DispId(1610743879)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610743879)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610743881)]
        bool EntityStatistics {
            [DispId(1610743881)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610743881)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610743883)]
        bool QueueStatistics {
            [DispId(1610743883)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610743883)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610743885)]
        bool ResourceStatistics {
            [DispId(1610743885)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610743885)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610743887)]
        bool ProcessStatistics {
            [DispId(1610743887)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610743887)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610743889)]
        bool TransporterStatistics {
            [DispId(1610743889)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610743889)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610743891)]
        bool ConveyorStatistics {
            [DispId(1610743891)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610743891)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        /// <summary>
        /// The two InitializeBetweenReplications switches are separate bools with separate ids, so
        /// callers must set each one explicitly.
        /// </summary>
        [DispId(1610743893)]
        bool InitializeStatisticsBetweenReplications {
            [DispId(1610743893)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610743893)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610743895)]
        bool InitializeSystemBetweenReplications {
            [DispId(1610743895)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610743895)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        /// <summary>
        /// String settings cross as BSTRs both ways: the setter sends an In copy, and the getter's
        /// returned BSTR is copied to a managed string and freed by the marshaler.
        /// </summary>
        [DispId(1610743897)]
        string ProjectTitle {
            [DispId(1610743897)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1610743897)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(1610743899)]
        string AnalystName {
            [DispId(1610743899)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1610743899)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// The replication count is typed as string, not int, so callers assign text such as "10".
        /// Any parsing or range checking happens natively, and non-numeric text is not rejected at
        /// compile time.
        /// </summary>
        [DispId(1610743901)]
        string NumberOfReplications {
            [DispId(1610743901)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1610743901)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// The warm-up value is text, and its unit lives in the separate WarmUpPeriodTimeUnits
        /// property. The two are set in separate calls, so changing one never adjusts the other.
        /// </summary>
        [DispId(1610743903)]
        string WarmUpPeriod {
            [DispId(1610743903)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1610743903)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(1610743905)]
        smTimeUnits WarmUpPeriodTimeUnits {
            [DispId(1610743905)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610743905)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        /// <summary>
        /// Same pairing as the warm-up settings: ReplicationLength is text, and its unit is the
        /// separate ReplicationLengthTimeUnits enum property.
        /// </summary>
        [DispId(1610743907)]
        string ReplicationLength {
            [DispId(1610743907)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1610743907)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(1610743909)]
        smTimeUnits ReplicationLengthTimeUnits {
            [DispId(1610743909)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610743909)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        /// <summary>
        /// HoursPerDay is also text, so fractional or expression-like input is passed through
        /// unchecked on the managed side.
        /// </summary>
        [DispId(1610743911)]
        string HoursPerDay {
            [DispId(1610743911)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1610743911)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// BaseTimeUnits is a separate smTimeUnits setting, independent of the two per-setting unit
        /// properties above.
        /// </summary>
        [DispId(1610743913)]
        smTimeUnits BaseTimeUnits {
            [DispId(1610743913)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610743913)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        /// <summary>
        /// The terminating condition is free text sent as a BSTR; its meaning and validation are
        /// entirely native.
        /// </summary>
        [DispId(1610743915)]
        string TerminatingCondition {
            [DispId(1610743915)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1610743915)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// The enum crosses by value, so its member values must match the native definition.
        /// </summary>
        [DispId(1610743917)]
        smDefaultReportDisplayOption DisplayDefaultReport {
            [DispId(1610743917)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610743917)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610743919)]
        string DefaultReport {
            [DispId(1610743919)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1610743919)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(1610743921)]
        bool DisableReportDatabase {
            [DispId(1610743921)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610743921)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        /// <summary>
        /// The ids jump here from 1610743921 to 1610744095. New members therefore cannot get an id
        /// by incrementing the previous one; it must come from the type library.
        /// </summary>
        [DispId(1610744095)]
        bool StationStatistics {
            [DispId(1610744095)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744095)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        /// <summary>
        /// DateTime marshals through COM as an OLE Automation DATE, a double. Very fine
        /// sub-millisecond precision and DateTime.Kind are not preserved across the call.
        /// </summary>
        [DispId(1610744097)]
        System.DateTime StartDateTime {
            [DispId(1610744097)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744097)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610744099)]
        bool ActivityAreaStatistics {
            [DispId(1610744099)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744099)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        /// <summary>
        /// UseCurrentStartDateTime is a separate bool from StartDateTime; setting one does not
        /// change the other.
        /// </summary>
        [DispId(1610744101)]
        bool UseCurrentStartDateTime {
            [DispId(1610744101)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744101)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610744103)]
        bool UseFractionalResourceUnits {
            [DispId(1610744103)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744103)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        /// <summary>
        /// Marshals as a plain enum by value, like the other sm-prefixed enum properties.
        /// </summary>
        [DispId(1610744105)]
        smTPETimeDisplayType TPETimeDisplay {
            [DispId(1610744105)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744105)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610744106)]
        string ProjectDescription {
            [DispId(1610744106)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1610744106)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// PrintScaleFactor is a 32-bit int on both sides; values outside int range cannot be
        /// expressed through this property.
        /// </summary>
        [DispId(1610744107)]
        int PrintScaleFactor {
            [DispId(1610744107)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744107)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610744108)]
        bool PrintPageBreaks {
            [DispId(1610744108)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744108)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        /// <summary>
        /// Both page bounds are optional objects marshaled as VARIANTs. Omitting one from C# passes
        /// Type.Missing, which arrives as a "parameter not found" VARIANT. Passing null instead
        /// arrives as VT_EMPTY, which the native side may treat differently.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(1610744109)]
        void PrintPages(
                [In, Optional, MarshalAs(UnmanagedType.Struct)] object startingPage,
                [In, Optional, MarshalAs(UnmanagedType.Struct)] object endingPage);

        [DispId(1610744110)]
        bool BlockTrace {
            [DispId(1610744110)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744110)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610744111)]
        bool HighlightActiveModule {
            [DispId(1610744111)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744111)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610744112)]
        bool ShowDefaultDescriptions {
            [DispId(1610744112)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744112)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610744113)]
        bool ShowUserDescriptions {
            [DispId(1610744113)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744113)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610744114)]
        bool ShowConnectionArrows {
            [DispId(1610744114)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744114)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610744115)]
        bool TankStatistics {
            [DispId(1610744115)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744115)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        /// <summary>
        /// AutoPublishSimVariables has only a getter, so assigning it from C# does not compile.
        /// </summary>
        [DispId(1610744116)]
        bool AutoPublishSimVariables {
            [DispId(1610744116)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }

        /// <summary>
        /// InitOPCSimVariables is write-only: only a setter is declared. Reading it from C# is a
        /// compile error, so its current value cannot be checked through this interface.
        /// </summary>
        [DispId(1610744117)]
        bool InitOPCSimVariables {
            [DispId(1610744117)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        /// <summary>
        /// OPCDataItems comes back as plain object, which must be cast before use.
        /// </summary>
        [DispId(1610744118)]
        object OPCDataItems {
            [DispId(1610744118)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// PreviousReplications is a 32-bit int, readable and writable.
        /// </summary>
        [DispId(1610744119)]
        int PreviousReplications {
            [DispId(1610744119)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744119)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        /// <summary>
        /// The getter is marked FHidden (TypeLibFunc 64) and there is no setter. It is hidden from
        /// type-library browsers but still callable.
        /// </summary>
        [DispId(1610744120)]
        bool AreDemoLimitsExceeded {
            [TypeLibFunc((System.Int16)64)]
            [DispId(1610744120)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }

        /// <summary>
        /// The seven ArraySize properties have consecutive ids 1610744121 through 1610744127. Each
        /// is an independent 32-bit int.
        /// </summary>
        [DispId(1610744121)]
        int ArraySizeGuidedMatrix {
            [DispId(1610744121)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744121)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610744122)]
        int ArraySizeCSET {
            [DispId(1610744122)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744122)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610744123)]
        int ArraySizeRSET {
            [DispId(1610744123)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744123)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610744124)]
        int ArraySizeRVEC {
            [DispId(1610744124)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744124)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610744125)]
        int ArraySizeMVEC {
            [DispId(1610744125)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744125)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610744126)]
        int ArraySizeIVEC {
            [DispId(1610744126)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744126)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        [DispId(1610744127)]
        int ArraySizeCVEC {
            [DispId(1610744127)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744127)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        /// <summary>
        /// LinePatternList and ModelLogic are plain object and must be cast before use.
        /// </summary>
        [DispId(1610744128)]
        object LinePatternList {
            [DispId(1610744128)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        [DispId(1610744129)]
        object ModelLogic {
            [DispId(1610744129)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.Interface)]
            get;
        }

        /// <summary>
        /// DisableRandomness is an independent bool, readable and writable.
        /// </summary>
        [DispId(1610744130)]
        bool DisableRandomness {
            [DispId(1610744130)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744130)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        /// <summary>
        /// AlwaysCompileOnGo is a bool setting; only its stored value is visible from here, not how
        /// Go uses it.
        /// </summary>
        [DispId(1610744131)]
        bool AlwaysCompileOnGo {
            [DispId(1610744131)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
            [DispId(1610744131)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            set;
        }

        /// <summary>
        /// FrameDelay is a read-only double; no setter is declared.
        /// </summary>
        [DispId(1610744132)]
        double FrameDelay {
            [DispId(1610744132)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }

        /// <summary>
        /// Read-only and marshaled from an OLE Automation DATE, so precision is limited as for
        /// StartDateTime.
        /// </summary>
        [DispId(1610744133)]
        System.DateTime LastModifiedDateTime {
            [DispId(1610744133)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            get;
        }

        /// <summary>
        /// VisualizationFileName is the last member, so it takes the final vtable slot. The native
        /// interface must provide a method in every slot up to and including this one.
        /// </summary>
        [DispId(1610744134)]
        string VisualizationFileName {
            [DispId(1610744134)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [DispId(1610744134)]
            [MethodImpl(MethodImplOptions.InternalCall)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }
    }
}
