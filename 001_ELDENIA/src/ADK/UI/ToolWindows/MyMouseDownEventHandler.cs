/*
 * Delegate types for mouse-down notifications carrying WinForms mouse arguments, and for scroll
 * bar use with no arguments.
 */
namespace ELDENIA.ADK.UI.ToolWindows
{
	public delegate void MyMouseDownEventHandler(System.Windows.Forms.MouseEventArgs e);

	public delegate void ScrollBarUsedEventHandler();
}
