namespace SolviTo.WFCU
{
	/// <summary>
	/// Return code of a run, set by the last recorded event; the utility exits with its value.
	/// </summary>
	public enum ErrorEnum
	{
		ERR_NOERROR,
		ERR_OS,
		ERR_SECURITY,
		ERR_WF,
		ERR_WFFAIL,
		ERR_UNKNOWN,
		ERR_OPTIONS,
		ERR_MULTIFILE,
		ERR_HELP,
		ERR_FILE,
		ERR_DIR,
		ERR_DECLINE,
		ERR_DCOM,
		ERR_DATA
	}
}
