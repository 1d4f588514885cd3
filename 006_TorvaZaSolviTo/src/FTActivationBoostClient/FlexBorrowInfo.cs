namespace TorvaZa.SolviTo.FTActivationBoostClient
{
    /// <summary>
    /// One borrowed feature as the helper service lists it (times as time_t seconds).
    /// </summary>
    public class FlexBorrowInfo
    {
        public string FeatureName;
        public long StartTime;
        public long EndTime;
        public FlexBorrowContext Context;
    }
}
