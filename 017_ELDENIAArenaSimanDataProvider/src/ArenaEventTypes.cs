namespace ELDENIA.Arena.SimanDataProvider
{
    /// <summary>
    /// The status notification codes (nInfo) that ArenaEngine acts on. ArenaEngine casts the same
    /// nInfo to StatusType, so each code has the value of the StatusType member of the same step;
    /// the statistics steps that StatusType does not name take codes it leaves free (17 to 19).
    /// </summary>
    public enum ArenaEventTypes
    {
        SYSTEM__BEGIN = (int)StatusType.RunBegin,
        SYSTEM__RUN_BEGIN_SIMULATION = (int)StatusType.RunBeginSimulation,
        SYSTEM__RUN_BEGIN_REPLICATION = (int)StatusType.RunBeginReplication,
        SYSTEM__RUN_END_REPLICATION = (int)StatusType.RunEndReplication,
        SYSTEM__RUN_END_SIMULATION = (int)StatusType.RunEndSimulation,
        SYSTEM__RUN_END = (int)StatusType.RunEnd,
        SYSTEM__RUN_ERROR = (int)StatusType.RunError,
        SYSTEM__RUN_END_PAUSE = (int)StatusType.Pause,
        SYSTEM__RUN_END_RESUME = (int)StatusType.Resume,
        SYSTEM__RUN_END_RESTART = (int)StatusType.Restart,
        SYSTEM__RUN_END_TERMINATE = (int)StatusType.Break,
        SYSTEM__CLEAR_SYSTEM = (int)StatusType.ClearSystem,
        SYSTEM__STATISTIC_COLLECTION__CLEAR_STATISTICS_BEGIN = (int)StatusType.ClearStats,
        SYSTEM__STATISTIC_COLLECTION__CLEAR_STATISTICS_END = 17,
        SYSTEM__STATISTIC_COLLECTION__UPDATE_INTERVAL_BEGIN = 18,
        SYSTEM__STATISTIC_COLLECTION__UPDATE_INTERVAL_END = 19,
        ENVIRONMENT__OPTIONS__RUN_SPEED_CHANGED = (int)StatusType.RunSpeedChanged,
    }
}
