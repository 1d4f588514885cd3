namespace ComCtrlsNet
{
    /// <summary>
    /// Raised before two tabs change places; setting e.Cancel keeps them where they are.
    /// </summary>
    public delegate void TabSwappingEventHandler(object sender, TabSwappingEventArgs e);
}
