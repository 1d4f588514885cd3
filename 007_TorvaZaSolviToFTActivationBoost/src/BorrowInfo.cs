/*
 * Holds one borrow as a feature name, start and end times, and a BorrowContext, all set once in
 * the constructor and exposed through read-only properties.
 */
namespace TorvaZa.SolviTo.FTActivationBoost
{
	public class BorrowInfo
	{
		string featureName;
		public string FeatureName { get { return featureName; } }
		private long startTime;
		public long StartTime { get { return startTime; } }
		private long endTime;
		public long EndTime { get { return endTime; } }
		BorrowContext context;
		public BorrowContext Context { get { return context; } }
		
		public BorrowInfo(string featureName, long startTime, long endTime, BorrowContext context)
		{
			this.featureName = featureName;
			this.startTime = startTime;
			this.endTime = endTime;
			this.context = context;
		}
	}
}
