namespace ComCtrlsNet
{
    /// <summary>
    /// Raised when the active tab changes from oldIndex to newIndex (-1 for none).
    /// </summary>
    public delegate void TabChangedEventHandler(int oldIndex, int newIndex);
}
