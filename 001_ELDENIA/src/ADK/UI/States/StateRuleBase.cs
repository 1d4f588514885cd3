namespace ELDENIA.ADK.UI.States
{
	/// <summary>
	/// Base of the rules registered with [StateRule] and [StatePostRule]: the state service creates
	/// them with their package and priority (0 is the highest) and applies them, in order of
	/// priority, before (rules) or after (post rules) a state is published.
	/// </summary>
	public abstract class StateRuleBase
	{
		private string m_packageId;
		private int m_priority;

		protected StateRuleBase(string packageId, int priority)
		{
			m_packageId = packageId;
			m_priority = priority;
		}

		public string PackageId
		{
			get { return m_packageId; }
		}

		public int Priority
		{
			get { return m_priority; }
		}

		public abstract RuleResult Apply(ref StateBase newState);
	}
}
