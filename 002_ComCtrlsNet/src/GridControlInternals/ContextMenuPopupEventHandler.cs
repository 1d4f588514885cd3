/*
 * Declares a handler signature taking a sender and ContextMenuPopupEventArgs.
 */
namespace ComCtrlsNet.GridControlInternals
{
    public delegate void ContextMenuPopupEventHandler(object sender, ContextMenuPopupEventArgs e);
}
