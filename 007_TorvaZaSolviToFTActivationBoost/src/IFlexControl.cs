namespace TorvaZa.SolviTo.FTActivationBoost
{
    /// <summary>
    /// Control of the FlexNet licence service (start, stop, restart, reread of the licence files).
    /// </summary>
    interface IFlexControl
    {
        void Start();
        void Stop();
        void Restart();
        void Reread();
        void LazyReread();
    }
}
