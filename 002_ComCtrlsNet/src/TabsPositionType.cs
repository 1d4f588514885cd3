namespace ComCtrlsNet
{
    /// <summary>
    /// The edge of a tab control that its tab strip sits on.
    /// </summary>
    public enum TabsPositionType
    {
        Top,
        Bottom
    }
}
