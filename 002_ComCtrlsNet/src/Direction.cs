namespace ComCtrlsNet
{
    /// <summary>
    /// The way a wizard moves through its pages.
    /// </summary>
    public enum Direction
    {
        Forward,
        Backward
    }
}
