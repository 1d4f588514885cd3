namespace SolviTo.WFCU
{
	/// <summary>
	/// State of a firewall profile as the utility reads and sets it.
	/// </summary>
	public enum FWState
	{
		Off,
		OnWithExceptions,
		OnWithoutExceptions
	}
}
