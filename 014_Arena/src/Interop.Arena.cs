namespace Arena {
    using System.Reflection;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    ///Possible values used by the PutClientEventMask method can be:
    ///smAllEvents
    ///smNoEvents
    ///</summary>
    [GuidAttribute("A4F6E47F-EACF-438A-88C2-686E1714FFB1")]
    public enum smEventMaskValue {
        
        /// <summary>
        /// Starts at 1, so the default value 0 of this enum is not a named member and an
        /// uninitialised field will not pass a valid mask.
        /// </summary>
        smAllEvents = 1,
        
        smNoEvents = 2,
    }
    
    /// <summary>
    ///Used by the Export method to determine the types of modules to export.
    ///</summary>
    [GuidAttribute("ACAE86FB-8F2C-48B2-937E-FA2D99837598")]
    public enum smExportType {
        
        smExportAll = 0,
        
        smExportSelected = 1,
    }
    
    /// <summary>
    ///The type of search to perform on the FindShape or ReplaceFont method.  smFindTag matches on the tag name, smFindName matches on the name the user assigned to the shape in the model, and smFindSpecial matches on a special value, such as smSelected which matches all the selected shapes.
    ///</summary>
    [GuidAttribute("F6323F29-5500-4B13-93E5-555B1898075A")]
    public enum smFindType {
        
        /// <summary>
        /// Starts at 1, so the zero default is not a valid search type.
        /// </summary>
        smFindTag = 1,
        
        smFindName = 2,
        
        smFindSpecial = 3,
    }
    
    /// <summary>
    ///Used by the Run method to determine how control is returned to the application once the simulation is no longer in the Running or FastForward states.  smGoWait returns control to the application when the simulation is put into an idle state (see simEventIdleModeEntered event in the Arena VBA Reference for more information).  smGoReturn returns control to the application immediately leaving the simulation in the state it was in at the time the method executed.
    ///</summary>
    [GuidAttribute("14A71BA2-7689-4DFC-B41E-4F8A92FC80DB")]
    public enum smGoType {
        
        smGoWait = 1,
        
        smGoReturn = 2,
    }
    
    /// <summary>
    ///Possible values used by the Shape method can be:
    ///smHandleNorthWest
    ///smHandleNorth
    ///smHandleNorthEast
    ///smHandleEast
    ///smHandleSouthEast
    ///smHandleSouth
    ///smHandleSouthWest
    ///smHandleWest
    ///</summary>
    [GuidAttribute("3B0B1E26-0CE8-45B6-9F09-4C59738EE407")]
    public enum smHandleType {
        
        smHandleNorthWest = 1,
        
        smHandleNorth = 2,
        
        smHandleNorthEast = 3,
        
        smHandleEast = 4,
        
        smHandleSouthEast = 5,
        
        smHandleSouth = 6,
        
        smHandleSouthWest = 7,
        
        smHandleWest = 8,
    }
    
    /// <summary>
    ///The type of horizontal alignment of the shape.
    ///</summary>
    [GuidAttribute("460D4318-780E-44FD-BC5C-18EBE7D08336")]
    public enum smHorizontalAlignType {
        
        smHorizontalAlignLeft = 0,
        
        smHorizontalAlignCenter = 1,
        
        smHorizontalAlignRight = 2,
    }
    
    /// <summary>
    ///Possible values used by the ActiveLayer and Hide methods can be:
    ///smLayerVisible
    ///smLayerHidden
    ///smLayerEntryPoint
    ///smLayerExitPoint
    ///smLayerRepeatPoint
    ///smLayerConnection
    ///smLayerModule
    ///smLayerOperandText
    ///smLayerQueue
    ///smLayerStorage
    ///smLayerParking
    ///smLayerSeize
    ///smLayerRoute
    ///smLayerSegment
    ///smLayerDistance
    ///smLayerNetwork
    ///smLayerPlot
    ///smLayerHistogram
    ///smLayerLevel
    ///smLayerClock
    ///smLayerDate
    ///smLayerVariable
    ///smLayerStation
    ///smLayerIntersection
    ///smLayerEntity
    ///smLayerResource
    ///smLayerTransporter
    ///smLayerGlobal
    ///</summary>
    [GuidAttribute("1A9A4594-38CD-4A61-A597-AA5180294D6D")]
    public enum smLayerType {
        
        /// <summary>
        /// Values 3 through 5 are unused, so the layer numbers are not contiguous and must not be
        /// used as array indexes without a range check.
        /// </summary>
        smLayerVisible = 1,
        
        smLayerHidden = 2,
        
        /// <summary>
        /// From here on each layer value equals the matching smShapeType value (EntryPoint 6
        /// through Global 31), so a shape type can be cast to its layer for these members only.
        /// </summary>
        smLayerEntryPoint = 6,
        
        smLayerExitPoint = 7,
        
        smLayerRepeatPoint = 8,
        
        smLayerConnection = 9,
        
        smLayerModule = 10,
        
        smLayerOperandText = 11,
        
        smLayerQueue = 12,
        
        smLayerStorage = 13,
        
        smLayerParking = 14,
        
        smLayerSeize = 15,
        
        smLayerRoute = 16,
        
        smLayerSegment = 17,
        
        smLayerDistance = 18,
        
        smLayerNetwork = 19,
        
        smLayerPlot = 20,
        
        smLayerHistogram = 21,
        
        smLayerLevel = 22,
        
        smLayerClock = 23,
        
        smLayerDate = 24,
        
        smLayerVariable = 25,
        
        smLayerStation = 26,
        
        smLayerIntersection = 27,
        
        smLayerEntity = 28,
        
        smLayerResource = 29,
        
        smLayerTransporter = 30,
        
        smLayerGlobal = 31,
    }
    
    /// <summary>
    ///Direction in which to fill the tank.
    ///</summary>
    [GuidAttribute("55BF3B2F-6E9F-4D6D-AA81-B890157BDA53")]
    public enum smLevelDirectionType {
        
        smLevelDirectionUp = 0,
        
        smLevelDirectionDown = 1,
        
        smLevelDirectionRight = 2,
        
        smLevelDirectionLeft = 3,
    }
    
    /// <summary>
    ///Display type.
    ///</summary>
    [GuidAttribute("2065619F-9CE0-47EB-9837-14E8EDAA8AB6")]
    public enum smLevelDisplayType {
        
        smLevelDisplayRectangle = 0,
        
        smLevelDisplayCircle = 1,
        
        smLevelDisplayDial = 2,
        
        smLevelDisplayDistributedFill = 3,
        
        smLevelDisplayFlow = 4,
    }
    
    /// <summary>
    ///Returns or sets the type of the license on the machine (e.g. Standard, Professional, Academic, Viewer).
    ///</summary>
    [GuidAttribute("217D1895-E530-4BB0-80C0-5BF439EB2F55")]
    public enum smLicenseType {
        
        /// <summary>
        /// Starts at 1; the zero default of this enum is not a named license type.
        /// </summary>
        smLicenseEvaluation = 1,
        
        smLicenseViewer = 2,
        
        smLicenseStandard = 3,
        
        smLicenseProfessional = 4,
        
        smLicenseEducation = 5,
        
        smLicenseTemplateRunner = 6,
        
        smLicenseSiman = 7,
        
        smLicenseRuntime = 8,
        
        smLicenseAcademic = 9,
    }
    
    /// <summary>
    ///Possible values used by the LinePattern method can be:
    ///smLinePatternNone
    ///smLinePatternName
    ///</summary>
    [GuidAttribute("55521213-C674-4874-9A50-8FA6F5F9FF84")]
    public enum smLinePatternType {
        
        smLinePatternNone = 0,
        
        smLinePatternName = 1,
    }
    
    /// <summary>
    ///Possible values used by the LineStyle method can be:
    ///smLineStyleNull
    ///smLineStyleSolid
    ///smLineStyleDashDot
    ///smLineStyleDash
    ///smLineStyleDot
    ///smLineStyleDashDotDot
    ///smLineStyleDashDashDot
    ///</summary>
    [GuidAttribute("B780A120-6D80-4C56-9286-DCA34D5EC565")]
    public enum smLineStyleType {
        
        smLineStyleNull = 0,
        
        smLineStyleSolid = 1,
        
        smLineStyleDashDot = 2,
        
        smLineStyleDash = 3,
        
        smLineStyleDot = 4,
        
        smLineStyleDashDotDot = 5,
        
        smLineStyleDashDashDot = 6,
    }
    
    /// <summary>
    ///Used by the Open and OpenEx method to determine what events Arena will fire.
    ///</summary>
    [GuidAttribute("D1198C4B-3D77-4D32-BA05-35327303C7A2")]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FHidden)]
    public enum smModelsOpenExType {
        
        smModelsOpenExNormal = 0,
        
        smModelsOpenExNoDocumentOpenEvent = 1,
        
        /// <summary>
        /// The values 0, 1 and 2 are declared as single choices; the type is not marked as flags,
        /// so combining them by OR is not borne out here.
        /// </summary>
        smModelsOpenExRebuildVBAEnvironment = 2,
    }
    
    /// <summary>
    ///The type of refresh rate of the model in Presentation Mode.
    ///</summary>
    [GuidAttribute("695AAB70-1428-44B0-BCCA-6BFD9C1428A4")]
    public enum smRefreshType {
        
        smRefreshNone = 0,
        
        smRefreshQuarter = 1,
        
        smRefreshHalf = 2,
        
        smRefreshThreeQuarter = 3,
        
        smRefreshFull = 4,
    }
    
    /// <summary>
    ///Possible values used by the GraphicType method can be:
    ///smShapeLine
    ///smShapeBox
    ///smShapePolyline
    ///smShapePolygon
    ///smShapeBezier
    ///smShapeArc
    ///smShapeEllipse
    ///smShapeText
    ///</summary>
    [GuidAttribute("979128B3-801B-4F39-8DE1-3B8950632E33")]
    public enum smShapeGraphicType {
        
        smShapeLine = 0,
        
        smShapeBox = 1,
        
        smShapePolyline = 2,
        
        smShapePolygon = 3,
        
        smShapeBezier = 4,
        
        smShapeArc = 5,
        
        smShapeEllipse = 6,
        
        smShapeText = 7,
    }
    
    /// <summary>
    ///Possible values used by the ShapeType method can be:
    ///smShapeGroup
    ///smShapeGraphic
    ///smShapeEntryPoint
    ///smShapeExitPoint (Entry/Exit points are collectively referred to as smLayerFlowChart)
    ///smShapeRepeatPoint
    ///smShapeConnection
    ///smShapeModule
    ///smShapeOperandText
    ///smShapeQueue
    ///smShapeStorageArea
    ///smShapeParkingArea
    ///smShapeSeizeArea (Seize/Queue/Storage/Parking Area are collectively referred to as smLayerQueue)
    ///smShapeRoute
    ///smShapeSegment
    ///smShapeDistance (Route/Segment/Distance are collectively referred to as smLayerNetwork)
    ///smShapeNetworkLink
    ///smShapeStatusPlot
    ///smShapeStatusHistogram
    ///smShapeStatusLevel
    ///smShapeStatusClock
    ///smShapeStatusDate
    ///smShapeStatusVariable (Plot/Histogram/Level/Clock/Date/Variable are collectively referred to as smLayerPlot)
    ///smShapeStation
    ///smShapeIntersection
    ///smShapeEntityPicture
    ///smShapeResourcePicture
    ///smShapeTransporterPicture
    ///smShapeGlobalPicture
    ///smShapeEmbedded
    ///smShapeSubmodel
    ///</summary>
    [GuidAttribute("98574C8B-1E9D-43B1-974B-DDD1E4759FF0")]
    public enum smShapeType {
        
        /// <summary>
        /// Group and Graphic (0 and 1) share no value with a layer, since 1 in smLayerType means
        /// Visible; a cast between the two enums is only meaningful from 6 up.
        /// </summary>
        smShapeGroup = 0,
        
        smShapeGraphic = 1,
        
        smShapeEntryPoint = 6,
        
        smShapeExitPoint = 7,
        
        smShapeRepeatPoint = 8,
        
        smShapeConnection = 9,
        
        smShapeModule = 10,
        
        smShapeOperandText = 11,
        
        smShapeQueue = 12,
        
        smShapeStorageArea = 13,
        
        smShapeParkingArea = 14,
        
        smShapeSeizeArea = 15,
        
        smShapeRoute = 16,
        
        smShapeSegment = 17,
        
        smShapeDistance = 18,
        
        smShapeNetworkLink = 19,
        
        smShapeStatusPlot = 20,
        
        smShapeStatusHistogram = 21,
        
        smShapeStatusLevel = 22,
        
        smShapeStatusClock = 23,
        
        smShapeStatusDate = 24,
        
        smShapeStatusVariable = 25,
        
        smShapeStation = 26,
        
        smShapeIntersection = 27,
        
        smShapeEntityPicture = 28,
        
        smShapeResourcePicture = 29,
        
        smShapeTransporterPicture = 30,
        
        smShapeGlobalPicture = 31,
        
        smShapeEmbedded = 32,
        
        /// <summary>
        /// Values 33 to 35 are unused, so Submodel is 36 and the values cannot be treated as a
        /// dense range.
        /// </summary>
        smShapeSubmodel = 36,
    }
    
    /// <summary>
    ///The type of line length displayed (ignored otherwise).
    ///</summary>
    [GuidAttribute("CE272AD2-9ADA-42BB-8C98-F0EE73246964")]
    public enum smShowDimensionsLineLengthType {
        
        smShowLineTotalLength = 0,
        
        smShowLineSegmentLengths = 1,
    }
    
    /// <summary>
    ///The type of showing dimensions.
    ///</summary>
    [GuidAttribute("FD33DCCB-02FA-4E53-85A0-79A9223BBC2F")]
    public enum smShowDimensionsType {
        
        smShowDimensionsNever = 0,
        
        smShowDimensionsAlways = 1,
        
        smShowDimensionsWhenSelected = 2,
    }
    
    /// <summary>
    ///The construct type portion of the model command set to activate.  For example, for the command "Create Queue myqueue;" the construct type portion would be smSimanConstructQueues.
    ///</summary>
    [GuidAttribute("47214D0E-DC46-4589-9256-1FBFC6E9F65F")]
    public enum smSimanConstructType {
        
        /// <summary>
        /// Values are fixed by the other program and have gaps (14, 16, 30, 31 and more are
        /// unused), and the entries from 201 up are separate from the construct numbers below them,
        /// so none may be renumbered.
        /// </summary>
        smSimanConstructArrivals = 1,
        
        smSimanConstructContinuous = 2,
        
        smSimanConstructConveyors = 3,
        
        smSimanConstructCounters = 4,
        
        smSimanConstructCstats = 5,
        
        smSimanConstructDiscrete = 6,
        
        smSimanConstructDistances = 7,
        
        smSimanConstructDistributions = 8,
        
        smSimanConstructDstats = 9,
        
        smSimanConstructEvents = 10,
        
        smSimanConstructInitialize = 11,
        
        smSimanConstructOutputs = 12,
        
        smSimanConstructParameters = 13,
        
        smSimanConstructRankings = 15,
        
        smSimanConstructResources = 17,
        
        smSimanConstructRules = 18,
        
        smSimanConstructSeeds = 19,
        
        smSimanConstructSegments = 20,
        
        smSimanConstructTables = 21,
        
        smSimanConstructTallies = 22,
        
        smSimanConstructTrace = 23,
        
        smSimanConstructTransporters = 24,
        
        smSimanConstructQueues = 25,
        
        smSimanConstructStorages = 26,
        
        smSimanConstructStations = 27,
        
        smSimanConstructAttributes = 28,
        
        smSimanConstructVariables = 29,
        
        smSimanConstructSequences = 32,
        
        smSimanConstructSchedules = 33,
        
        smSimanConstructIntersections = 34,
        
        smSimanConstructLinks = 35,
        
        smSimanConstructLayouts = 36,
        
        /// <summary>
        /// Shares the value 36 with smSimanConstructLayouts, so a value of 36 read back cannot tell
        /// the two names apart, and a switch over this enum cannot list both as separate cases.
        /// </summary>
        smSimanConstructEntities = 36,
        
        smSimanConstructNetworks = 37,
        
        smSimanConstructRedirects = 38,
        
        smSimanConstructFiles = 39,
        
        smSimanConstructBlockages = 41,
        
        smSimanConstructFrequencies = 42,
        
        smSimanConstructStateSets = 43,
        
        smSimanConstructNicknames = 44,
        
        smSimanConstructFailures = 45,
        
        smSimanConstructStatics = 46,
        
        smSimanConstructSets = 47,
        
        smSimanConstructRecipes = 48,
        
        smSimanConstructLevels = 49,
        
        smSimanConstructRates = 50,
        
        smSimanConstructExpressions = 52,
        
        smSimanConstructReports = 53,
        
        smSimanConstructReportLines = 54,
        
        smSimanConstructActivityAreas = 57,
        
        smSimanConstructTanks = 67,
        
        smSimanConstructRegulators = 68,
        
        smSimanConstructSensors = 69,
        
        /// <summary>
        /// Values from 201 on form their own block, apart from the construct numbers that go up to
        /// 69.
        /// </summary>
        smSimanConstructTime = 201,
        
        smSimanConstructProgramFile = 202,
        
        smSimanConstructAnalyst = 203,
        
        smSimanConstructCompany = 204,
        
        smSimanConstructBaseName = 205,
        
        smSimanConstructProjectName = 206,
        
        smSimanConstructRunDate = 207,
        
        smSimanConstructModDate = 208,
        
        smSimanConstructString = 209,
    }
    
    /// <summary>
    ///The direction in which to space shapes apart.
    ///</summary>
    [GuidAttribute("92AAE168-1CE9-4F9C-B2A8-1AF0936B95E4")]
    public enum smSpaceType {
        
        smSpaceVertically = 0,
        
        smSpaceHorizontally = 1,
    }
    
    /// <summary>
    ///Indicates the state the simulation is in.
    ///</summary>
    [GuidAttribute("1B9C8C8A-5D02-41E3-BD49-82C3D19E39E9")]
    public enum smStateType {
        
        /// <summary>
        /// The numbering must match the other program's state codes; adding or reordering members
        /// would change what each number read back means.
        /// </summary>
        smStateModelEdit = 0,
        
        smStateReady = 1,
        
        smStateCleared = 2,
        
        smStateInitializing = 3,
        
        smStateInitialized = 4,
        
        smStateChecking = 5,
        
        smStateWarning = 6,
        
        smStateError = 7,
        
        smStateUserInterrupt = 8,
        
        smStateCommandMode = 9,
        
        smStateStepComplete = 10,
        
        smStateReplicationComplete = 11,
        
        smStateRunComplete = 12,
        
        smStateRunning = 13,
        
        smStateStepping = 14,
        
        smStateFastForward = 15,
        
        smStateBreakOnTime = 16,
        
        smStateBreakOnModule = 17,
        
        smStateBreakOnEntity = 18,
        
        smStateBreakOnWatch = 19,
        
        smStatePlaybackStepComplete = 20,
        
        smStatePlaybackRunComplete = 21,
    }
    
    /// <summary>
    ///Indicates the state the simulation is in.
    ///</summary>
    public enum smStateTypeX {
        
        /// <summary>
        /// Same names and values as smStateType but with no GUID attribute, so it is not exposed as
        /// a type-library type; the two enums must be kept in step by hand, and a cast between them
        /// only holds while every value matches.
        /// </summary>
        smStateModelEdit = 0,
        
        smStateReady = 1,
        
        smStateCleared = 2,
        
        smStateInitializing = 3,
        
        smStateInitialized = 4,
        
        smStateChecking = 5,
        
        smStateWarning = 6,
        
        smStateError = 7,
        
        smStateUserInterrupt = 8,
        
        smStateCommandMode = 9,
        
        smStateStepComplete = 10,
        
        smStateReplicationComplete = 11,
        
        smStateRunComplete = 12,
        
        smStateRunning = 13,
        
        smStateStepping = 14,
        
        smStateFastForward = 15,
        
        smStateBreakOnTime = 16,
        
        smStateBreakOnModule = 17,
        
        smStateBreakOnEntity = 18,
        
        smStateBreakOnWatch = 19,
        
        smStatePlaybackStepComplete = 20,
        
        smStatePlaybackRunComplete = 21,
    }
    
    /// <summary>
    ///The display type of time portion in the TPE buttons (ignored otherwise).  "smTPENothing" means that the button will not show the time portion.  "smTPESeconds" means that the button will only show seconds and not the fractional part of seconds.  "smTPEMilliseconds" means that the button will only show the fractional part of seconds and not the seconds portion.  "smTPESecondsAndMilliseconds" means that the button will shows both seconds and the fractions of seconds.
    ///</summary>
    [GuidAttribute("1A458151-0419-43FD-94B2-BEC75D80F029")]
    public enum smTPETimeDisplayType {
        
        smTPENothing = 0,
        
        smTPESeconds = 1,
        
        smTPEMilliseconds = 2,
        
        smTPESecondsAndMilliseconds = 3,
    }
    
    /// <summary>
    ///The display format type.
    ///</summary>
    [GuidAttribute("6794A4E0-61B4-4218-BB29-2E0811D0D42B")]
    public enum smTimeFormat {
        
        smTimeFormat12Hour = 0,
        
        smTimeFormat24Hour = 1,
    }
    
    /// <summary>
    ///The time units (ignored for time values displayed as clock values).
    ///</summary>
    [GuidAttribute("36C833C5-FC0E-46D5-BD05-6C3AE725AAF6")]
    public enum smTimeUnits {
        
        smDays = 0,
        
        smHours = 1,
        
        smMinutes = 2,
        
        smSeconds = 3,
    }
    
    /// <summary>
    ///The type of vertical alignment of the shape.
    ///</summary>
    [GuidAttribute("348C0403-A7C4-4006-B6B8-AC7B072003C2")]
    public enum smVerticalAlignType {
        
        smVerticalAlignTop = 0,
        
        /// <summary>
        /// There is no member with the value 1; Top is 0 and Bottom is 2, so a center alignment
        /// would have to be passed as a raw 1 if the other program accepts it.
        /// </summary>
        smVerticalAlignBottom = 2,
    }
    
    /// <summary>
    ///The Wait type.
    ///</summary>
    [GuidAttribute("28B22689-546B-40C5-B3B7-5B885A6DC4FA")]
    public enum smWaitType {
        
        smWaitPoint = 0,
        
        smWaitLine = 1,
    }
    
    /// <summary>
    ///The window show style.
    ///</summary>
    [GuidAttribute("AE2820B8-65A2-4F55-9B74-C710EFF46AC3")]
    public enum smWindowStyleType {
        
        smWindowStyleHide = 0,
        
        /// <summary>
        /// The numbers are out of declaration order and follow the window show codes the other
        /// program expects, so Show is 5 while Normal is 1; they must not be renumbered to run in
        /// sequence.
        /// </summary>
        smWindowStyleShow = 5,
        
        smWindowStyleNormal = 1,
        
        smWindowStyleMinimize = 2,
        
        smWindowStyleMaximize = 3,
        
        /// <summary>
        /// Restore is 9 and not 4, so the enum's values have gaps; a cast from an arbitrary integer
        /// can yield an unnamed value.
        /// </summary>
        smWindowStyleRestore = 9,
    }
    
    /// <summary>
    ///Represents a graphical status plot on the IntellEdit Plots Layer.
    ///</summary>
    [DefaultMemberAttribute("shape")]
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    [GuidAttribute("F44AA189-18AA-11D0-BE81-0020AF0F614B")]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FCanCreate)]
    [ComImportAttribute()]
    public class statusPlotClass : IStatusPlot, statusPlot {

        /// <summary>
        /// Bound by dispatch id; the id, not the method name, selects the call, so it must match
        /// the other program's interface. The minimum and maximum are integers, so fractional axis
        /// bounds cannot be passed.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610743811)]
        public virtual extern void AddExpression([In()] [MarshalAs(UnmanagedType.BStr)] string expr, [In()] int minimum, [In()] int maximum, [In()] int numberHistoryPoints, [In()] bool stepped, [In()] int color);
    }
    
    /// <summary>
    ///Contains one control parameter value and information about that parameter.
    ///</summary>
    [StructLayoutAttribute(LayoutKind.Sequential, Pack=8)]
    public struct tagControlsValue {
        
        /// <summary>
        ///The index to this parameter in the controls collection.
        ///</summary>
        public int index;
        
        /// <summary>
        ///The name of this parameter.
        ///</summary>
        [MarshalAs(UnmanagedType.BStr)]
        public string Name;
        
        /// <summary>
        ///The current value for this parameter.
        ///</summary>
        public double value;
        
        /// <summary>
        ///Flags for this parameter (see the ArenaControls.OptQuestIsEditable method for more information).
        ///</summary>
        public int options;
        
        /// <summary>
        ///The type of the parameter in the high byte and the subtype in the low byte. If the high byte contains 0 then this is a 
        ///normal type parameter. If the 1st byte has 1 then this is a response parameter (the low byte will have 1 if with respect 
        ///to and 2 otherwise). If the 1st byte has 2 then this is is a feasibility constraint (the low byte will contain a 
        ///combination of flags indicating information about the constraint - see the Constraint Types OptQuest Option Key table 
        ///in the optimization Arena Extension API section in the Extension Builder help section).  If the 1st byte contains 3 then 
        ///this is a weighted control.  If the 1st byte contains 4 then this is objective constraint (the low byte will contain a 
        ///combination of flags indicating information about the constraint - see the Constraint Types OptQuest Option Key table in 
        ///the optimization Arena Extension API section in the Extension Builder help section).  If the 1st byte contains 5 then this 
        ///is a PAR control.  Of the high byte contains 6 then this is a threshold control.  If the high byte contains 7 then this is 
        ///a step control.  If the high byte contains 8 then this is a solution parameter.
        ///</summary>
        public int Type;
    }
    
    /// <summary>
    ///Represents a transporter on a transport approach or according to the "smLayerTransporter" value of the ShapeType method, the graphic shape for a transporter picture.
    ///</summary>
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    [GuidAttribute("90080AA1-17D0-11D0-BE81-0020AF0F614B")]
    [DefaultMemberAttribute("shape")]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FCanCreate)]
    [ComImportAttribute()]
    public class transporterPictureClass : ITransporterPicture, transporterPicture {

        /// <summary>
        /// Shares dispatch id 1610743811 with AddExpression; this is allowed because each id is
        /// scoped to its own class interface.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610743811)]
        public virtual extern void SetPicture([In()] [MarshalAs(UnmanagedType.BStr)] string State, [In()] [MarshalAs(UnmanagedType.BStr)] string pictureFile, [In()] int pictureIndex);
    }
    
    /// <summary>
    ///Represents a graphical window or view into a model .
    ///</summary>
    [ClassInterfaceAttribute(ClassInterfaceType.None)]
    [GuidAttribute("79253504-1E06-11D0-BE86-0020AF0F614B")]
    [TypeLibTypeAttribute(TypeLibTypeFlags.FCanCreate)]
    [ComImportAttribute()]
    public class viewClass : IView, view {

        /// <summary>
        /// The dispatch ids of this class run from 1610743811 upward in declaration order; a
        /// changed id sends the call to a different member on the other side.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610743811)]
        public virtual extern void ZoomAll();

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610743812)]
        public virtual extern void ZoomHome();

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610743813)]
        public virtual extern void ZoomSelected();

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610743814)]
        public virtual extern void ZoomMax();

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610743815)]
        public virtual extern void ZoomIn();

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610743816)]
        public virtual extern void ZoomOut();

        /// <summary>
        /// The argument is marshalled as a COM interface pointer, so the object passed must
        /// implement the namedView interface.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610743817)]
        public virtual extern void ZoomView([In()] [MarshalAs(UnmanagedType.Interface)] namedView namedView);

        /// <summary>
        /// The two corners are given as four integers in model coordinates; the order is upper-left
        /// x, upper-left y, then lower-right x and y.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610743818)]
        public virtual extern void ZoomRegion([In()] int upperLeftX, [In()] int upperLeftY, [In()] int lowerRightX, [In()] int lowerRightY);

        /// <summary>
        /// The shape is marshalled as an IDispatch pointer, so any object passed must support late
        /// binding.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610743819)]
        public virtual extern void PanToObject([In()] [MarshalAs(UnmanagedType.IDispatch)] object shape, [In()] bool center);

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610743820)]
        public virtual extern void Paste([In()] int x, [In()] int y);

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610743821)]
        public virtual extern void Show([In()] smWindowStyleType style);

        /// <summary>
        /// The getter and setter share one dispatch id, as a COM indexed property does; they form
        /// the RunLayer property with the layer as its index.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispIdAttribute(1610743848)]
        public virtual extern bool get_RunLayer([In()] smLayerType layerNum);

        /// <summary>
        /// Must keep the same dispatch id as get_RunLayer, or the pair would no longer be one
        /// property.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispIdAttribute(1610743848)]
        public virtual extern void set_RunLayer([In()] smLayerType layerNum, [In()] bool value);

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610743853)]
        public virtual extern void Print();

        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610743854)]
        public virtual extern void PrintOut();
        
        /// <summary>
        /// The dispatch ids jump from the print methods to 1610743866, so the ids in between belong
        /// to members not declared in this class; the value must not be changed to follow the ones
        /// above.
        /// </summary>
        [System.Runtime.CompilerServices.MethodImpl(System.Runtime.CompilerServices.MethodImplOptions.InternalCall)]
        [DispIdAttribute(1610743866)]
        public virtual extern void SetLinePattern([In()] smLinePatternType Type, [In()] [MarshalAs(UnmanagedType.BStr)] string Name);
    }
}
