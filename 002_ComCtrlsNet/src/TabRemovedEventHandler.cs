namespace ComCtrlsNet
{
    /// <summary>
    /// Raised with the index of the tab that is to be removed.
    /// </summary>
    public delegate void TabRemovedEventHandler(int index);
}
