namespace SolviTo.WFCU
{
	/// <summary>
	/// Kind of an event recorded by EventMgr.
	/// </summary>
	public enum WFCUEventType
	{
		ERROR,
		WARNING,
		INFORMATIONAL,
		UNKNOWN,
		WFCU_EVENT_ERROR
	}
}
