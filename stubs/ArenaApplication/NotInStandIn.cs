// Part of the simulation program's stand-in: the members of the automation interfaces that no caller of the stand-in uses;
// each says so when called. A helper who needs one implements it in its own file and takes its line out of here.
using System;
using System.Collections;
using Arena;

namespace ArenaApplication
{
    public partial class Application
    {
        void IArenaApp.Quit() { throw Application.NotInStandIn(); }
        void IArenaApp.Show( smWindowStyleType style) { throw Application.NotInStandIn(); }
        bool IArenaApp.HasFeature( int feature) { throw Application.NotInStandIn(); }
        void IArenaApp.InvokeAddIn( string AddInName) { throw Application.NotInStandIn(); }
        void IArenaApp.SetStatusBarText( string text) { throw Application.NotInStandIn(); }
        void IArenaApp.OptQuestClosed() { throw Application.NotInStandIn(); }
        void IArenaApp.OptQuestOpened() { throw Application.NotInStandIn(); }
        Visualization IArenaApp.GetVisualization( Arena.Model Model) { throw Application.NotInStandIn(); }
    }

    public partial class ModelList
    {
        int IModels.Find( smFindType findType, string text, int start) { throw Application.NotInStandIn(); }
        Arena.Model IModels.Add() { throw Application.NotInStandIn(); }
        Arena.Model IModels.Open( string Name) { throw Application.NotInStandIn(); }
        void IModels.Close() { throw Application.NotInStandIn(); }
        Arena.Model IModels.OpenEx( string Name, smModelsOpenExType openType) { throw Application.NotInStandIn(); }
    }

    public partial class Model
    {
        /// <summary>
        /// In the real model interface, Save and SaveAs write the model, Print and PrintOut print
        /// it, and Check checks it; here each throws before doing anything, so no file is written
        /// and nothing is printed.
        /// </summary>
        void IModel.Save() { throw Application.NotInStandIn(); }
        void IModel.SaveAs( string pathname) { throw Application.NotInStandIn(); }
        void IModel.Close() { throw Application.NotInStandIn(); }
        void IModel.Print() { throw Application.NotInStandIn(); }
        void IModel.PrintOut() { throw Application.NotInStandIn(); }
        void IModel.DecreaseSpeed() { throw Application.NotInStandIn(); }
        void IModel.IncreaseSpeed() { throw Application.NotInStandIn(); }
        void IModel.ViewResults() { throw Application.NotInStandIn(); }
        void IModel.ViewSIMAN() { throw Application.NotInStandIn(); }
        void IModel.WriteSIMAN() { throw Application.NotInStandIn(); }
        void IModel.Check() { throw Application.NotInStandIn(); }
        void IModel.BreakOnTime( double time) { throw Application.NotInStandIn(); }
        void IModel.ImportModules( string specifier, string location, string table, string extension) { throw Application.NotInStandIn(); }
        void IModel.ExportModules( string specifier, string location, string table, string extension, smExportType exportType) { throw Application.NotInStandIn(); }
        void IModel.Show() { throw Application.NotInStandIn(); }
        void IModel.ShowReport( string reportName) { throw Application.NotInStandIn(); }
        void IModel.PrintPages( object startingPage, object endingPage) { throw Application.NotInStandIn(); }
    }

    public partial class Siman
    {
        /// <summary>
        /// In the real SIMAN interface, these get_ and set_ accessors read and change the running
        /// simulation's state; here every one throws, so no getter returns a value and no setter
        /// stores the value passed in.
        /// </summary>
        int ISIMAN.RunCurrentReplication() { throw Application.NotInStandIn(); }
        double ISIMAN.get_IndexVariable() { throw Application.NotInStandIn(); }
        double ISIMAN.get_RateValue( int index) { throw Application.NotInStandIn(); }
        double ISIMAN.get_RatePreviousValue( int index) { throw Application.NotInStandIn(); }
        double ISIMAN.get_LevelValue( int index) { throw Application.NotInStandIn(); }
        double ISIMAN.get_LevelPreviousValue( int index) { throw Application.NotInStandIn(); }
        double ISIMAN.get_ConveyorVelocity( int conveyorNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.get_TransporterVelocity( int transporterNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.get_CounterLimit( int counterNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.get_EntitySequenceIndexAttribute( int entityLocation) { throw Application.NotInStandIn(); }
        int ISIMAN.get_EntityStationAttribute( int entityLocation) { throw Application.NotInStandIn(); }
        int ISIMAN.get_EntitySequenceAttribute( int entityLocation) { throw Application.NotInStandIn(); }
        int ISIMAN.get_ResourceCapacity( int resourceNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.get_IntersectionNumber( int stationNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.get_ResourceState( int resourceNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.get_TransporterUnitStatus( int transporterNumber, int unitNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.get_SequenceStation( int sequenceSetNumber, int index) { throw Application.NotInStandIn(); }
        double ISIMAN.get_ParameterValue( int parameterSetNumber, int parameterNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.get_TransporterUnitVelocity( int transporterNumber, int unitNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.get_TableFunction( int tableNumber, double xValue) { throw Application.NotInStandIn(); }
        double ISIMAN.get_EntityAttribute( int entityLocation, int attributeNumber) { throw Application.NotInStandIn(); }
        void ISIMAN.set_IndexVariable( int retval) { throw Application.NotInStandIn(); }
        void ISIMAN.set_RateValue( int index, double retval) { throw Application.NotInStandIn(); }
        void ISIMAN.set_RatePreviousValue( int index, double retval) { throw Application.NotInStandIn(); }
        void ISIMAN.set_LevelValue( int index, double retval) { throw Application.NotInStandIn(); }
        void ISIMAN.set_LevelPreviousValue( int index, double retval) { throw Application.NotInStandIn(); }
        void ISIMAN.set_ConveyorVelocity( int conveyorNumber, double retval) { throw Application.NotInStandIn(); }
        void ISIMAN.set_TransporterVelocity( int transporterNumber, double retval) { throw Application.NotInStandIn(); }
        void ISIMAN.set_CounterLimit( int counterNumber, int retval) { throw Application.NotInStandIn(); }
        void ISIMAN.set_EntitySequenceIndexAttribute( int entityLocation, int retval) { throw Application.NotInStandIn(); }
        void ISIMAN.set_EntityStationAttribute( int entityLocation, int retval) { throw Application.NotInStandIn(); }
        void ISIMAN.set_EntitySequenceAttribute( int entityLocation, int retval) { throw Application.NotInStandIn(); }
        void ISIMAN.set_ResourceCapacity( int resourceNumber, int retval) { throw Application.NotInStandIn(); }
        void ISIMAN.set_IntersectionNumber( int stationNumber, int retval) { throw Application.NotInStandIn(); }
        void ISIMAN.set_ResourceState( int resourceNumber, int retval) { throw Application.NotInStandIn(); }
        void ISIMAN.set_TransporterUnitStatus( int transporterNumber, int unitNumber, int retval) { throw Application.NotInStandIn(); }
        void ISIMAN.set_SequenceStation( int sequenceSetNumber, int index, int retval) { throw Application.NotInStandIn(); }
        void ISIMAN.set_ParameterValue( int parameterSetNumber, int parameterNumber, double retval) { throw Application.NotInStandIn(); }
        void ISIMAN.set_TransporterUnitVelocity( int transporterNumber, int unitNumber, double retval) { throw Application.NotInStandIn(); }
        void ISIMAN.set_TableFunction( int tableNumber, double xValue, double retval) { throw Application.NotInStandIn(); }
        void ISIMAN.set_EntityAttribute( int entityLocation, int attributeNumber, double retval) { throw Application.NotInStandIn(); }
        int ISIMAN.ActiveEntity() { throw Application.NotInStandIn(); }
        double ISIMAN.FrequencyCategoryStandardPercent( int frequencyNumber, int category) { throw Application.NotInStandIn(); }
        double ISIMAN.FrequencyCategoryRestrictedPercent( int p1, int p2) { throw Application.NotInStandIn(); }
        void ISIMAN.EntityAssignAttributes( int entityLocation, object sourceArray) { throw Application.NotInStandIn(); }
        void ISIMAN.EntityCopyAttributes( int entityLocation, out object destArray) { throw Application.NotInStandIn(); }
        void ISIMAN.StatisticsClearAll() { throw Application.NotInStandIn(); }
        void ISIMAN.WriteSummaryReport() { throw Application.NotInStandIn(); }
        void ISIMAN.CalendarCancelEntity( int entityLocation) { throw Application.NotInStandIn(); }
        void ISIMAN.CounterClear( int counterNumber) { throw Application.NotInStandIn(); }
        void ISIMAN.CStatClear( int cstatNumber) { throw Application.NotInStandIn(); }
        void ISIMAN.DStatClear( int dstatNumber) { throw Application.NotInStandIn(); }
        void ISIMAN.FrequencyClear( int frequencyNumber) { throw Application.NotInStandIn(); }
        void ISIMAN.TallyClear( int tallyNumber) { throw Application.NotInStandIn(); }
        void ISIMAN.CounterRecordObservation( int counterNumber, int increment) { throw Application.NotInStandIn(); }
        int ISIMAN.EntityCreate() { throw Application.NotInStandIn(); }
        void ISIMAN.EntityDispose( int entityLocation) { throw Application.NotInStandIn(); }
        void ISIMAN.SignalSend( int signalNumber) { throw Application.NotInStandIn(); }
        void ISIMAN.EntitySendToStation( int entityLocation, int stationNumber) { throw Application.NotInStandIn(); }
        void ISIMAN.EntityInsertIntoQueueByRank( int entityLocation, int queueNumber) { throw Application.NotInStandIn(); }
        void ISIMAN.EntityInsertIntoQueue( int entityLocation, int queueNumber) { throw Application.NotInStandIn(); }
        void ISIMAN.QueueRemoveEntity( int entityLocation, int queueNumber) { throw Application.NotInStandIn(); }
        void ISIMAN.SignalSendLimited( int signalNumber, int numberToRelease) { throw Application.NotInStandIn(); }
        void ISIMAN.EntitySetPicture( int entityLocation, int newPicture) { throw Application.NotInStandIn(); }
        void ISIMAN.TallyRecordObservation( int tallyNumber, double value) { throw Application.NotInStandIn(); }
        void ISIMAN.EntitySendToBlockNumber( int entityLocation, int blockNumber, double timeDelay) { throw Application.NotInStandIn(); }
        void ISIMAN.EntityScheduleEvent( int entityLocation, int eventNumber, double timeDelay) { throw Application.NotInStandIn(); }
        void ISIMAN.EntitySendToBlockLabel( int entityLocation, double timeDelay, string blockLabel) { throw Application.NotInStandIn(); }
        void ISIMAN.WriteStringToReportFile( string @string) { throw Application.NotInStandIn(); }
        int ISIMAN.EntitiesNumberOfActive() { throw Application.NotInStandIn(); }
        int ISIMAN.ErrorValue() { throw Application.NotInStandIn(); }
        /// <summary>
        /// The Maximum members report sizes from the loaded model in the real interface; here they
        /// throw, so no count is returned.
        /// </summary>
        int ISIMAN.RatesMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.LevelsMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.VariablesMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.XValuesMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.ArrivalsMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.OutputStatisticsMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.AttributeSymbolsMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.AttributesMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.BlockagesMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.SIMANBlocksMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.CountersMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.ConveyorsMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.CStatsMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.DistributionElementsMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.DStatsMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.ExpressionsMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.FailuresMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.FilesMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.FrequenciesMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.IntersectionsMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.LinksMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.NetworksMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.ParametersMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.QueuesMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.RecipesMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.ResourcesMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.ReportLinesMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.ReportsMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.RulesMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.SchedulesMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.SeedsMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.SequencesMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.SetsMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.StationsMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.StoragesMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.StatesetsMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.StaticsMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.TablesMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.TalliesMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.TransportersMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.VariableSymbolsMaximum() { throw Application.NotInStandIn(); }
        int ISIMAN.TraceLevel() { throw Application.NotInStandIn(); }
        int ISIMAN.CalendarFirstEntity() { throw Application.NotInStandIn(); }
        string ISIMAN.ProgramFile() { throw Application.NotInStandIn(); }
        int ISIMAN.CalendarNextEntity( int entityLocation) { throw Application.NotInStandIn(); }
        int ISIMAN.EntityEventNumber( int entityLocation) { throw Application.NotInStandIn(); }
        int ISIMAN.StorageNumberOfEntities( int storageNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.QueueFirstEntity( int queueNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.QueueLastEntity( int queueNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.QueuePreviousEntity( int entityLocation) { throw Application.NotInStandIn(); }
        int ISIMAN.QueueNextEntity( int entityLocation) { throw Application.NotInStandIn(); }
        int ISIMAN.GroupNumberOfEntities( int entityLocation) { throw Application.NotInStandIn(); }
        int ISIMAN.QueueNumberOfEntities( int queueNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.ResourceNumberBusy( int resourceNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.ResourceFailures( int resourceNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.EntityNumber( int entityLocation) { throw Application.NotInStandIn(); }
        int ISIMAN.ParameterNumberOfValues( int parameterSetNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.StationEntitiesTransferring( int stationNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.FrequencyNumberOfCategories( int frequencyNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.LinkZoneLength( int linkNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.LinkType( int linkNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.IntersectionLength( int IntersectionNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.TransporterNumberOfUnits( int transporterNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.LinkNumberOfZones( int linkNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.LinkTravelDirection( int linkNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.LinkNumberOfOccupiedZones( int linkNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.TransporterNumberBusy( int transporterNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.IntersectionStatus( int IntersectionNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.LinkBeginningIntersection( int linkNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.LinkEndingIntersection( int linkNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.BlockageQuantity( int blockageNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.SetNumberOfMembers( int setNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.ConveyorStatus( int conveyorNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.ConveyorNumberConveyingCells( int conveyorNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.ConveyorLength( int conveyorNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.ConveyorNumberAccumulatedEntities( int conveyorNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.ConveyorNumberConveyingEntities( int conveyorNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.ConveyorLengthConveying( int conveyorNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityEventTime( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.ConveyorLengthAccumulated( int conveyorNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.ExpressionValue( int expressionNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.CStatMaximum( int cstatNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.CStatMinimum( int cstatNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.CStatStandardDeviation( int cstatNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.CStatTimePeriod( int cstatNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.DStatMaximum( int dstatNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.DStatMinimum( int dstatNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.DStatStandardDeviation( int dstatNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.DStatTimePeriod( int dstatNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.TallyMaximum( int tallyNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.TallyMinimum( int tallyNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.TallyNumberOfObservations( int tallyNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.TallyStandardDeviation( int tallyNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.FrequencyTotalTime( int frequencyNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.FrequencyRestrictedTime( int frequencyNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.TransporterAcceleration( int transporterNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.TransporterDeceleration( int transporterNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.LinkTurningVelocityFactor( int transporterNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.LinkVelocityFactor( int linkNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.IntersectionVelocityFactor( int IntersectionNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.TallyHalfWidth( int tallyNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.TallyBatchSize( int tallyNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.TallyNumberOfBatches( int tallyNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.TallyLastObservation( int tallyNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.DStatHalfWidth( int dstatNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.DStatBatchSize( int dstatNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.DStatNumberOfBatches( int dstatNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.DStatLastValue( int dstatNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.CStatHalfWidth( int cstatNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.CStatBatchSize( int cstatNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.CStatNumberOfBatches( int cstatNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.CStatLastValue( int cstatNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.FrequencyLastValue( int frequencyNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.OutputMaximumAcrossReplications( int outputNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.OutputMinimumAcrossReplications( int outputNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.OutputAverageAcrossReplications( int outputNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.OutputHalfWidthAcrossReplications( int outputNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.TallyBatchAverage( int tallyNumber, int batchNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.DStatBatchAverage( int dstatNumber, int batchNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.CStatBatchAverage( int cstatNumber, int batchNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.LinkZoneStatus( int linkNumber, int zoneNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.GroupedEntitySequenceIndex( int entityLocation, int rank) { throw Application.NotInStandIn(); }
        int ISIMAN.GroupedEntityLocation( int representativeEntityLocation, int entRank) { throw Application.NotInStandIn(); }
        int ISIMAN.GroupedEntityStation( int entityLocation, int rank) { throw Application.NotInStandIn(); }
        int ISIMAN.GroupedEntitySequence( int entityLocation, int rank) { throw Application.NotInStandIn(); }
        int ISIMAN.QueuedEntitySequenceIndex( int queueNumber, int rank) { throw Application.NotInStandIn(); }
        int ISIMAN.QueueEntityLocationAtRank( int rank, int queueNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.QueuedEntityStation( int queueNumber, int rank) { throw Application.NotInStandIn(); }
        int ISIMAN.QueuedEntitySequence( int queueNumber, int rank) { throw Application.NotInStandIn(); }
        int ISIMAN.SetMember( int setNumber, int setIndex) { throw Application.NotInStandIn(); }
        int ISIMAN.SetMemberIndex( int setNumber, int memberNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.SequenceStationOffset( int entityLocation, int offset) { throw Application.NotInStandIn(); }
        int ISIMAN.TransporterUnitSizeType( int transporterNumber, int unitNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.TransporterUnitDestinationLink( int transporterNumber, int unitNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.TransporterUnitDestinationIntersection( int transporterNumber, int unitNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.TransporterUnitDestinationZoneNumber( int transporterNumber, int unitNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.LinkConnectingBetweenIntersections( int beginIntersectionNumber, int endIntersectionNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.TransporterLocation( int transporterNumber, int unitNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.TransporterLinkLocation( int transporterNumber, int unitNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.TransporterUnitZoneLocation( int transporterNumber, int unitNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.TransporterUnitSize( int transporterNumber, int unitNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.GroupedEntityAttributesSum( int entityLocation, int attributeNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.QueuedEntityAttributesSum( int queueNumber, int attributeNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.FrequencyCategoryAverage( int frequencyNumber, int category) { throw Application.NotInStandIn(); }
        double ISIMAN.FrequencyCategoryCount( int frequencyNumber, int category) { throw Application.NotInStandIn(); }
        double ISIMAN.FrequencyTimeInCategory( int frequencyNumber, int category) { throw Application.NotInStandIn(); }
        double ISIMAN.TransporterUnitZoneArrivalTime( int transporterNumber, int unitNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.TransporterUnitTimeWaitingInZone( int transporterNumber, int unitNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.ConveyorEntityLocation( int conveyorNumber, int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.StringEvaluateFormula( string formulaString) { throw Application.NotInStandIn(); }
        int ISIMAN.EntityDistanceToTransporter( int transporterNumber, int stationNumber, int p3) { throw Application.NotInStandIn(); }
        int ISIMAN.DistanceSetValue( int distanceSetNumber, int startStationNumber, int endStationNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.NetworkDistance( int networkNumber, int beginIntersectionNumber, int endIntersectionNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.NetworkNextTravelIntersection( int networkNumber, int beginIntersectionNumber, int destinationIntersectionNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.SegmentLength( int segmentSet, int startStation, int endStation) { throw Application.NotInStandIn(); }
        double ISIMAN.AttributeValue( int entityLocation, int attributeNumber, int index1, int index2) { throw Application.NotInStandIn(); }
        double ISIMAN.ExpressionValueWithIndices( int expressionInstanceNumber, int index1, int index2) { throw Application.NotInStandIn(); }
        double ISIMAN.VariableValue( int variableNumber, int index1, int index2) { throw Application.NotInStandIn(); }
        double ISIMAN.GroupedEntityAttribute( int entityLocation, int rank, int attributeNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.QueuedEntityAttribute( int queueNumber, int rank, int attributeNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.FrequencyCategoryLimit( int frequencyNumber, int category, int whichLimit) { throw Application.NotInStandIn(); }
        string ISIMAN.ConstructString( smSimanConstructType p1, int p2, int p3) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleContinuousEmpiricalPS( int parameterSet, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleRandomPS( int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleBetaPS( int parameterSet, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleDiscreteEmpiricalPS( int parameterSet, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleErlangPS( int parameterSet, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleExponentialPS( int parameterSet, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleGammaPS( int parameterSet, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SamplePoissonPS( int parameterSet, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleJohnsonPS( int parameterSet, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleLognormalPS( int parameterSet, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleNormalPS( int parameterSet, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleTriangularPS( int parameterSet, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleUniformPS( int parameterSet, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleWeibullPS( int parameterSet, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleExponential( double mean, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SamplePoisson( double mean, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleContinuousEmpirical( object arrayOfValues, int numberOfValues, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleDiscreteEmpirical( object arrayOfValues, int numberOfValues, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleErlang( double mean, int k, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleBeta( double alpha1, double alpha2, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleGamma( double beta, double alpha, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleLognormal( double mean, double standardDeviation, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleUniform( double minimum, double maximum, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleWeibull( double beta, double alpha, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleNormal( double mean, double standardDeviation, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleTriangular( double minimum, double mode, double maximum, int randomStream) { throw Application.NotInStandIn(); }
        double ISIMAN.SampleJohnson( double gamma, double delta, double lambda, double p4, int randomStream) { throw Application.NotInStandIn(); }
        void ISIMAN.set_InitialResourceCapacity( int resourceNumber, int p1) { throw Application.NotInStandIn(); }
        void ISIMAN.VariableInformation( int variableNumber, out string Name, out string categoryName, out string responseCategoryName, out int clearOption, out int startingVariableIndex, out int endingVariableIndex, out int numDimensions, out int firstLowerLimit, out int firstUpperLimit, out int secondLowerLimit, out int secondUpperLimit) { throw Application.NotInStandIn(); }
        double ISIMAN.ResourceBusyCost( int resourceNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.ResourceIdleCost( int resourceNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.ResourceUsageCost( int resourceNumber) { throw Application.NotInStandIn(); }
        /// <summary>
        /// The time-conversion and calendar members convert durations and elapsed time against the
        /// model's base time in the real interface; here they throw instead of returning a
        /// converted value.
        /// </summary>
        double ISIMAN.SecondsToBaseTime( double timeDurationInSeconds) { throw Application.NotInStandIn(); }
        double ISIMAN.MinutesToBaseTime( double timeDurationInMinutes) { throw Application.NotInStandIn(); }
        double ISIMAN.HoursToBaseTime( double timeDurationInHours) { throw Application.NotInStandIn(); }
        double ISIMAN.DaysToBaseTime( double timeDurationInDays) { throw Application.NotInStandIn(); }
        double ISIMAN.ScheduleCurrentValue( int scheduleNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.ResourceTotalQuantitySeized( int resourceNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.GroupType( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.ResourceInstantaneousUtilization( int resourceNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityCreationTime( int entityLocation) { throw Application.NotInStandIn(); }
        int ISIMAN.EntitySerialNumber( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityNonValueAddedCost( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityNonValueAddedTime( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityOtherCost( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityOtherTime( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityStartTime( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityTransferCost( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityTransferTime( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityValueAddedCost( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityValueAddedTime( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityWaitCost( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityWaitTime( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityNonValueAddedCostDifference( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityNonValueAddedTimeDifference( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityOtherCostDifference( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityOtherTimeDifference( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityStartTimeDifference( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityTransferCostDifference( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityTransferTimeDifference( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityValueAddedCostDifference( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityValueAddedTimeDifference( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityWaitCostDifference( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.EntityWaitTimeDifference( int entityLocation) { throw Application.NotInStandIn(); }
        int ISIMAN.EntityCurrentStation( int entityLocation) { throw Application.NotInStandIn(); }
        int ISIMAN.EntityPlannedStation( int entityLocation) { throw Application.NotInStandIn(); }
        double ISIMAN.InitialEntityHoldCostRate( int entityType) { throw Application.NotInStandIn(); }
        double ISIMAN.InitialEntityNonValueAddedCost( int entityType) { throw Application.NotInStandIn(); }
        double ISIMAN.InitialEntityOtherCost( int entityType) { throw Application.NotInStandIn(); }
        int ISIMAN.InitialEntityPicture( int entityType) { throw Application.NotInStandIn(); }
        double ISIMAN.InitialEntityTransferCost( int entityType) { throw Application.NotInStandIn(); }
        double ISIMAN.InitialEntityValueAddedCost( int entityType) { throw Application.NotInStandIn(); }
        double ISIMAN.InitialEntityWaitCost( int entityType) { throw Application.NotInStandIn(); }
        double ISIMAN.EntitiesValueAddedCost() { throw Application.NotInStandIn(); }
        double ISIMAN.EntitiesNonValueAddedCost() { throw Application.NotInStandIn(); }
        double ISIMAN.EntitiesWaitCost() { throw Application.NotInStandIn(); }
        double ISIMAN.EntitiesTransferCost() { throw Application.NotInStandIn(); }
        double ISIMAN.EntitiesOtherCost() { throw Application.NotInStandIn(); }
        double ISIMAN.EntitiesTotalCost() { throw Application.NotInStandIn(); }
        double ISIMAN.ResourcesUsageCost() { throw Application.NotInStandIn(); }
        double ISIMAN.ResourcesBusyCost() { throw Application.NotInStandIn(); }
        double ISIMAN.ResourcesIdleCost() { throw Application.NotInStandIn(); }
        double ISIMAN.ResourcesTotalCost() { throw Application.NotInStandIn(); }
        double ISIMAN.SystemTotalCost() { throw Application.NotInStandIn(); }
        int ISIMAN.EntitiesNumberRecorded() { throw Application.NotInStandIn(); }
        double ISIMAN.TimeSinceLastClear() { throw Application.NotInStandIn(); }
        int ISIMAN.EntitiesNumberInOfType( int entityType) { throw Application.NotInStandIn(); }
        int ISIMAN.EntitiesNumberOutOfType( int entityType) { throw Application.NotInStandIn(); }
        int ISIMAN.EntitiesNumberOfActiveOfType( int entityType) { throw Application.NotInStandIn(); }
        double ISIMAN.StationValueAddedTime( int stationNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.StationNonValueAddedTime( int stationNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.StationWaitTime( int stationNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.StationTransferTime( int stationNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.StationOtherTime( int stationNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.StationTotalTime( int stationNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.StationValueAddedCost( int stationNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.StationNonValueAddedCost( int stationNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.StationWaitCost( int stationNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.StationTransferCost( int stationNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.StationOtherCost( int stationNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.StationTotalCost( int stationNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.AreaValueAddedTime( int areaNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.AreaNonValueAddedTime( int areaNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.AreaWaitTime( int areaNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.AreaTransferTime( int areaNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.AreaOtherTime( int areaNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.AreaTotalTime( int areaNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.AreaValueAddedCost( int areaNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.AreaNonValueAddedCost( int areaNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.AreaWaitCost( int areaNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.AreaTransferCost( int areaNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.AreaOtherCost( int areaNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.AreaTotalCost( int areaNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.MfgOrdersNumberReleased() { throw Application.NotInStandIn(); }
        int ISIMAN.MfgOrdersNumberGoodCompleted() { throw Application.NotInStandIn(); }
        int ISIMAN.MfgOrdersNumberBadCompleted() { throw Application.NotInStandIn(); }
        int ISIMAN.MfgOrdersNumberReleasedOfType( int entityType) { throw Application.NotInStandIn(); }
        int ISIMAN.MfgOrdersNumberGoodCompletedOfType( int entityType) { throw Application.NotInStandIn(); }
        int ISIMAN.MfgOrdersNumberBadCompletedOfType( int entityType) { throw Application.NotInStandIn(); }
        double ISIMAN.OperationParameterValue( int opParameterNumber, int entityLocation) { throw Application.NotInStandIn(); }
        int ISIMAN.CalendarYear( double elapsedTimeValue) { throw Application.NotInStandIn(); }
        int ISIMAN.CalendarMonth( double elapsedTimeValue) { throw Application.NotInStandIn(); }
        int ISIMAN.CalendarDayOfYear( double elapsedTimeValue) { throw Application.NotInStandIn(); }
        int ISIMAN.CalendarDayOfMonth( double elapsedTimeValue) { throw Application.NotInStandIn(); }
        int ISIMAN.CalendarDayOfWeek( double elapsedTimeValue) { throw Application.NotInStandIn(); }
        int ISIMAN.CalendarHour( double elapsedTimeValue) { throw Application.NotInStandIn(); }
        int ISIMAN.CalendarMinute( double elapsedTimeValue) { throw Application.NotInStandIn(); }
        int ISIMAN.CalendarSecond( double elapsedTimeValue) { throw Application.NotInStandIn(); }
        int ISIMAN.CalendarWeek( double elapsedTimeValue) { throw Application.NotInStandIn(); }
        double ISIMAN.CalendarDateToBaseTime( int year, int month, int day) { throw Application.NotInStandIn(); }
        double ISIMAN.MaterialQuantityOnOrder( int materialNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.MaterialQuantityOnHand( int materialNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.MaterialQuantityRequiredForNotReleased( int materialNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.MaterialQuantityRequiredForReleased( int materialNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.ResourceNumberBusyFractional( int resourceNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.get_entityType( int entityLocation) { throw Application.NotInStandIn(); }
        void ISIMAN.set_entityType( int entityLocation, int Type) { throw Application.NotInStandIn(); }
        double ISIMAN.get_EntityHoldCostRate( int entityLocation) { throw Application.NotInStandIn(); }
        void ISIMAN.set_EntityHoldCostRate( int entityLocation, double rate) { throw Application.NotInStandIn(); }
        double ISIMAN.get_TankCapacity( int tankNumber) { throw Application.NotInStandIn(); }
        void ISIMAN.set_TankCapacity( int tankNumber, double capacity) { throw Application.NotInStandIn(); }
        double ISIMAN.get_TankLevel( int tankNumber) { throw Application.NotInStandIn(); }
        void ISIMAN.set_TankLevel( int tankNumber, double level) { throw Application.NotInStandIn(); }
        double ISIMAN.get_TankNetRate( int tankNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.get_TankQtyAdded( int tankNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.get_TankQtyRemoved( int tankNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.get_RegulatorMaxRate( int regulatorNumber) { throw Application.NotInStandIn(); }
        void ISIMAN.set_RegulatorMaxRate( int regulatorNumber, double rate) { throw Application.NotInStandIn(); }
        int ISIMAN.get_RegulatorState( int regulatorNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.get_RegulatorRate( int regulatorNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.get_RegulatorQtyAdded( int regulatorNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.get_RegulatorQtyRemoved( int regulatorNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.get_RegulatorTank( int regulatorNumber) { throw Application.NotInStandIn(); }
        double ISIMAN.get_SensorLocation( int sensorID) { throw Application.NotInStandIn(); }
        int ISIMAN.get_SensorState( int sensorID) { throw Application.NotInStandIn(); }
        void ISIMAN.set_SensorState( int sensorID, int State) { throw Application.NotInStandIn(); }
        int ISIMAN.get_SensorTank( int sensorID) { throw Application.NotInStandIn(); }
        int ISIMAN.get_SensorIsCovered( int sensorID) { throw Application.NotInStandIn(); }
        double ISIMAN.get_FlowRate( int numSrcReg, int numDestReg) { throw Application.NotInStandIn(); }
        bool ISIMAN.get_EntityLocationIsValid( int entityLocation) { throw Application.NotInStandIn(); }
        void ISIMAN.set_SensorLocation( int sensorID, double location) { throw Application.NotInStandIn(); }
        object ISIMAN.get_VariableArrayValueAsVariant( int variableNumber) { throw Application.NotInStandIn(); }
        void ISIMAN.set_VariableArrayValueAsVariant( int variableNumber, object value) { throw Application.NotInStandIn(); }
        object ISIMAN.ExpressionValueAsVariant( int expressionNumber) { throw Application.NotInStandIn(); }
        smDataType ISIMAN.VariableDataType( int variableNumber) { throw Application.NotInStandIn(); }
        void ISIMAN.set_InitialVariableArrayValueAsVariant( int index, object p1) { throw Application.NotInStandIn(); }
        object ISIMAN.get_EntityAttributeAsVariant( int entityLocation, int attributeNumber) { throw Application.NotInStandIn(); }
        void ISIMAN.set_EntityAttributeAsVariant( int entityLocation, int attributeNumber, object value) { throw Application.NotInStandIn(); }
        object ISIMAN.GroupedEntityAttributeAsVariant( int entityLocation, int rank, int attributeNumber) { throw Application.NotInStandIn(); }
        object ISIMAN.QueuedEntityAttributeAsVariant( int queueNumber, int rank, int attributeNumber) { throw Application.NotInStandIn(); }
        smDataType ISIMAN.AttributeDataType( int attributeNumber) { throw Application.NotInStandIn(); }
        void ISIMAN.VariableSetForce( int variableNumber, object forcedValue) { throw Application.NotInStandIn(); }
        void ISIMAN.VariableRemoveForce( int variableNumber) { throw Application.NotInStandIn(); }
        bool ISIMAN.VariableIsForced( int variableNumber) { throw Application.NotInStandIn(); }
        void ISIMAN.ExpressionSetForce( int expressionNumber, object forcedValue) { throw Application.NotInStandIn(); }
        void ISIMAN.ExpressionRemoveForce( int expressionNumber) { throw Application.NotInStandIn(); }
        bool ISIMAN.ExpressionIsForced( int expressionNumber) { throw Application.NotInStandIn(); }
        int ISIMAN.UBoundRow( string ArrayName) { throw Application.NotInStandIn(); }
        int ISIMAN.UBoundCol( string ArrayName) { throw Application.NotInStandIn(); }
    }
}
