// Stand-in for the enums of the diagnostics COM interop assembly (values as the callers cast them).
namespace WelraRix.SolviTo.Diagnostics.PIA
{
	public enum RNADiagSeverity
	{
		RNADiagError = 1,
		RNADiagWarning = 2,
		RNADiagInfo = 4,
		RNADiagAudit = 8
	}

	public enum RNADiagAudience
	{
		RNADiagAdmin = 1,
		RNADiagOperator = 2,
		RNADiagDeveloper = 4
	}

	/// <summary>Direction of travel through the log: toward the first record or toward the latest one.</summary>
	public enum RNADiagnosticDirection
	{
		rnaFIRST = 0,
		rnaLATEST = 1
	}

	/// <summary>Where a read starts: the session's cursor (the end of the log for a new session), the end, or where the last read stopped.</summary>
	public enum RNADiagnosticPosition
	{
		rnaCURSOR = 0,
		rnaEND = 1,
		rnaCACHE = 2
	}
}
