/*
 * Button-set and size choices for an info form, numbered from zero.
 */
namespace ELDENIA.ADK.UI
{
	#region IInfoForm

	public enum InfoFormButtons : int
	{
		bOK = 0,
		bYesNo = 1,
		bOkCancel = 2,
		bEndContinue = 3
	}

	public enum InfoFormSize : int
	{
		Default = 0,

		Medium = 1,

		Large = 2
	}
	#endregion
}
