namespace ComCtrlsNet
{
    /// <summary>
    /// Raised after the tabs at index1 and index2 have changed places.
    /// </summary>
    public delegate void TabSwappedEventHandler(int index1, int index2);
}
