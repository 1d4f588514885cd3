/*
 * Icon and button-set choices for a report form, numbered from zero; None is the icon default.
 */
namespace ELDENIA.ADK.UI
{
	#region IReportForm
	public enum ReportIcon : int
	{
		None = 0,

		Error = 1,

		Exclamation = 2,

		Information = 3,

		Question = 4
	}

	public enum ReportButtons : int
	{
		rbOK = 0,

		rbOKDetails = 1,

		rbOKContinue = 2,

		rbOKDetailsContinue = 3,

		rbQuitDetailsContinue = 4,

		rbYesNo = 5,

		rbYesNoCancel = 6,

		rbYesNoDetails = 7
	}
	#endregion
}
