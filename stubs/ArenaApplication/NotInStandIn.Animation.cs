// Part of the simulation program's stand-in: the members of part 017's copies of the automation interfaces that no
// caller of the stand-in uses; each says so when called.
using Sdp = ELDENIA.Arena.SimanDataProvider;

namespace ArenaApplication
{
    public partial class Application
    {
        /// <summary>
        /// Every member of the application's interface copy throws in this stub, unlike the
        /// simulation program's own application object, which returns its parent, panels and open
        /// models and carries out Quit, Show and the other commands.
        /// </summary>
        Sdp.IArenaApp Sdp.IArenaApp.Application { get { throw Application.NotInStandIn(); } }
        Sdp.IArenaApp Sdp.IArenaApp.Parent { get { throw Application.NotInStandIn(); } }
        object Sdp.IArenaApp.Panels { get { throw Application.NotInStandIn(); } }
        Sdp.IModels Sdp.IArenaApp.Models { get { throw Application.NotInStandIn(); } }
        object Sdp.IArenaApp.VBE { get { throw Application.NotInStandIn(); } }
        Sdp.smLicenseType Sdp.IArenaApp.LicenseType { get { throw Application.NotInStandIn(); } }
        object Sdp.IArenaApp.Pan { get { throw Application.NotInStandIn(); } }
        void Sdp.IArenaApp.Quit() { throw Application.NotInStandIn(); }
        void Sdp.IArenaApp.Show(Sdp.smWindowStyleType style) { throw Application.NotInStandIn(); }
        void Sdp.IArenaApp.refresh() { throw Application.NotInStandIn(); }
        bool Sdp.IArenaApp.HasFeature(int feature) { throw Application.NotInStandIn(); }
        void Sdp.IArenaApp.InvokeAddIn(string AddInName) { throw Application.NotInStandIn(); }
        void Sdp.IArenaApp.SetStatusBarText(string text) { throw Application.NotInStandIn(); }
        void Sdp.IArenaApp.OptQuestClosed() { throw Application.NotInStandIn(); }
        void Sdp.IArenaApp.OptQuestOpened() { throw Application.NotInStandIn(); }
    }

    public partial class Model
    {
        /// <summary>
        /// Every member of the model's interface copy in this block throws in this stub, unlike the
        /// simulation program, where these properties read and set the model's settings and the
        /// methods act on the open model.
        /// </summary>
        Sdp.IArenaApp Sdp.IModel.Application { get { throw Application.NotInStandIn(); } }
        Sdp.IModels Sdp.IModel.Parent { get { throw Application.NotInStandIn(); } }
        object Sdp.IModel.ActiveView { get { throw Application.NotInStandIn(); } }
        object Sdp.IModel.NamedViews { get { throw Application.NotInStandIn(); } }
        /// <summary>
        /// State throws through this copy even though the model keeps its run state in m_state and
        /// returns it through its public State, while the simulation program returns the state
        /// through this member.
        /// </summary>
        Sdp.smStateType Sdp.IModel.State { get { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.QuietMode { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        string Sdp.IModel.Path { get { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.Saved { get { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.BatchMode { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        Sdp.ISIMAN Sdp.IModel.SIMAN { get { throw Application.NotInStandIn(); } }
        Sdp.IModules Sdp.IModel.Modules { get { throw Application.NotInStandIn(); } }
        object Sdp.IModel.Embeddeds { get { throw Application.NotInStandIn(); } }
        object Sdp.IModel.Shapes { get { throw Application.NotInStandIn(); } }
        object Sdp.IModel.Connections { get { throw Application.NotInStandIn(); } }
        Sdp.IStations Sdp.IModel.Stations { get { throw Application.NotInStandIn(); } }
        object Sdp.IModel.Intersections { get { throw Application.NotInStandIn(); } }
        object Sdp.IModel.Routes { get { throw Application.NotInStandIn(); } }
        object Sdp.IModel.Segments { get { throw Application.NotInStandIn(); } }
        Sdp.IDistances Sdp.IModel.Distances { get { throw Application.NotInStandIn(); } }
        object Sdp.IModel.NetworkLinks { get { throw Application.NotInStandIn(); } }
        object Sdp.IModel.Queues { get { throw Application.NotInStandIn(); } }
        object Sdp.IModel.StorageAreas { get { throw Application.NotInStandIn(); } }
        object Sdp.IModel.SeizeAreas { get { throw Application.NotInStandIn(); } }
        Sdp.IParkingAreas Sdp.IModel.ParkingAreas { get { throw Application.NotInStandIn(); } }
        object Sdp.IModel.EntityPictures { get { throw Application.NotInStandIn(); } }
        object Sdp.IModel.ResourcePictures { get { throw Application.NotInStandIn(); } }
        object Sdp.IModel.TransporterPictures { get { throw Application.NotInStandIn(); } }
        object Sdp.IModel.GlobalPictures { get { throw Application.NotInStandIn(); } }
        object Sdp.IModel.StatusVariables { get { throw Application.NotInStandIn(); } }
        object Sdp.IModel.StatusClocks { get { throw Application.NotInStandIn(); } }
        object Sdp.IModel.StatusDates { get { throw Application.NotInStandIn(); } }
        object Sdp.IModel.StatusLevels { get { throw Application.NotInStandIn(); } }
        object Sdp.IModel.StatusHistograms { get { throw Application.NotInStandIn(); } }
        object Sdp.IModel.StatusPlots { get { throw Application.NotInStandIn(); } }
        Sdp.ISubmodels Sdp.IModel.Submodels { get { throw Application.NotInStandIn(); } }
        Sdp.ISubmodel Sdp.IModel.ContainingSubmodel { get { throw Application.NotInStandIn(); } }
        string Sdp.IModel.ExternalRef { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        /// <summary>
        /// PauseBetweenReplications throws through this copy, though the model's public property of
        /// that name holds the value that its Go reads.
        /// </summary>
        bool Sdp.IModel.PauseBetweenReplications { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.RunInFullScreenMode { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.CostingStatistics { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.EntityStatistics { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.QueueStatistics { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.ResourceStatistics { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.ProcessStatistics { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.TransporterStatistics { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.ConveyorStatistics { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.InitializeStatisticsBetweenReplications { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.InitializeSystemBetweenReplications { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        string Sdp.IModel.ProjectTitle { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        string Sdp.IModel.AnalystName { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        string Sdp.IModel.WarmUpPeriod { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        Sdp.smTimeUnits Sdp.IModel.WarmUpPeriodTimeUnits { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        Sdp.smTimeUnits Sdp.IModel.ReplicationLengthTimeUnits { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        string Sdp.IModel.TerminatingCondition { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        string Sdp.IModel.DefaultReport { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.DisableReportDatabase { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.StationStatistics { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.ActivityAreaStatistics { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.UseFractionalResourceUnits { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        Sdp.smTPETimeDisplayType Sdp.IModel.TPETimeDisplay { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        string Sdp.IModel.ProjectDescription { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        int Sdp.IModel.PrintScaleFactor { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.PrintPageBreaks { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.BlockTrace { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.HighlightActiveModule { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.ShowDefaultDescriptions { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.ShowUserDescriptions { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.ShowConnectionArrows { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.TankStatistics { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.AutoPublishSimVariables { get { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.InitOPCSimVariables { set { throw Application.NotInStandIn(); } }
        object Sdp.IModel.OPCDataItems { get { throw Application.NotInStandIn(); } }
        /// <summary>
        /// PreviousReplications throws here, though the model's public property of that name
        /// supplies the replication numbers of its runs.
        /// </summary>
        int Sdp.IModel.PreviousReplications { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.AreDemoLimitsExceeded { get { throw Application.NotInStandIn(); } }
        int Sdp.IModel.ArraySizeGuidedMatrix { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        int Sdp.IModel.ArraySizeCSET { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        int Sdp.IModel.ArraySizeRSET { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        int Sdp.IModel.ArraySizeRVEC { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        int Sdp.IModel.ArraySizeMVEC { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        int Sdp.IModel.ArraySizeIVEC { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        int Sdp.IModel.ArraySizeCVEC { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        object Sdp.IModel.LinePatternList { get { throw Application.NotInStandIn(); } }
        object Sdp.IModel.ModelLogic { get { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.DisableRandomness { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IModel.AlwaysCompileOnGo { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        System.DateTime Sdp.IModel.LastModifiedDateTime { get { throw Application.NotInStandIn(); } }
        string Sdp.IModel.VisualizationFileName { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        void Sdp.IModel.Save() { throw Application.NotInStandIn(); }
        void Sdp.IModel.SaveAs(string pathname) { throw Application.NotInStandIn(); }
        void Sdp.IModel.Close() { throw Application.NotInStandIn(); }
        void Sdp.IModel.Print() { throw Application.NotInStandIn(); }
        void Sdp.IModel.PrintOut() { throw Application.NotInStandIn(); }
        /// <summary>
        /// End, Step and StartOver throw through this copy, while the model's public methods of
        /// those names reset or advance its run state, as the simulation program does through these
        /// members.
        /// </summary>
        void Sdp.IModel.End() { throw Application.NotInStandIn(); }
        void Sdp.IModel.Step() { throw Application.NotInStandIn(); }
        void Sdp.IModel.StartOver() { throw Application.NotInStandIn(); }
        void Sdp.IModel.DecreaseSpeed() { throw Application.NotInStandIn(); }
        void Sdp.IModel.IncreaseSpeed() { throw Application.NotInStandIn(); }
        void Sdp.IModel.ViewResults() { throw Application.NotInStandIn(); }
        void Sdp.IModel.ViewSIMAN() { throw Application.NotInStandIn(); }
        void Sdp.IModel.WriteSIMAN() { throw Application.NotInStandIn(); }
        void Sdp.IModel.Check() { throw Application.NotInStandIn(); }
        void Sdp.IModel.BreakOnTime(double time) { throw Application.NotInStandIn(); }
        void Sdp.IModel.ImportModules(string specifier, string location, string table, string extension) { throw Application.NotInStandIn(); }
        void Sdp.IModel.ExportModules(string specifier, string location, string table, string extension, Sdp.smExportType exportType) { throw Application.NotInStandIn(); }
        void Sdp.IModel.Show() { throw Application.NotInStandIn(); }
        void Sdp.IModel.ShowReport(string reportName) { throw Application.NotInStandIn(); }
        void Sdp.IModel.PrintPages(object startingPage, object endingPage) { throw Application.NotInStandIn(); }
    }

    public partial class ModelVisualization
    {
        Sdp.IStatusExpressions Sdp.IVisualization.StatusExpressions { get { throw Application.NotInStandIn(); } }
        Sdp.ISimanObjects Sdp.IVisualization.SimanObjects { get { throw Application.NotInStandIn(); } }
        bool Sdp.IVisualization.FilterMmfStatusExpressions { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IVisualization.FilterMmfInternalStatusExpressions { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IVisualization.FilterMmfRoutes { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IVisualization.FilterMmfResources { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IVisualization.FilterMmfQueues { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IVisualization.FilterMmfStorages { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IVisualization.FilterMmfTransporters { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IVisualization.FilterMmfConveyors { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        bool Sdp.IVisualization.FilterMmfEntities { get { throw Application.NotInStandIn(); } set { throw Application.NotInStandIn(); } }
        Sdp.IExpressionLookups Sdp.IVisualization.GetExpressionLookups(Sdp.IModuleDefinition moduleDefinition) { throw Application.NotInStandIn(); }
        Sdp.IExpressionReplacements Sdp.IVisualization.GetExpressionReplacements(Sdp.IModuleDefinition moduleDefinition) { throw Application.NotInStandIn(); }
        object[] Sdp.IVisualization.GetCustomExpressions(Sdp.IModuleDefinition moduleDefinition) { throw Application.NotInStandIn(); }
        string[] Sdp.IVisualization.GetSimanObjectsByName(int listId, string name) { throw Application.NotInStandIn(); }
        object[] Sdp.IVisualization.GetSimanObjectsByNames(int listId, string[] names) { throw Application.NotInStandIn(); }
        object[] Sdp.IVisualization.GetModuleDefinitionsCustomExpressions() { throw Application.NotInStandIn(); }
        object[] Sdp.IVisualization.GetElements() { throw Application.NotInStandIn(); }
        object[] Sdp.IVisualization.GetModuleLookups() { throw Application.NotInStandIn(); }
    }
}
