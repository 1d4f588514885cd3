/*
 * Custom window message codes for a list view control, each equal to LCM_FIRST plus 1 to 3.
 */
namespace ELDENIA.ADK.UI.ToolWindows
{
	public enum ListViewControlExMessage
	{
		// Messages

		LCM_FIRST = 0x4770,  // Listview items control messages 
		LCM_GETROWSCOUNT = (LCM_FIRST + 0x1),
		LCM_GETCELLRECTANGLE = (LCM_FIRST + 0x2),
		LCM_GETCELLTEXT = (LCM_FIRST + 0x3)
	}
}
