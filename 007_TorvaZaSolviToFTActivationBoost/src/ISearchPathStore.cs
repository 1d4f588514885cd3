using TorvaZa.SolviTo.FTACommon;

namespace TorvaZa.SolviTo.FTActivationBoost
{
    /// <summary>
    /// A place where a licence search path is kept.
    /// </summary>
    interface ISearchPathStore
    {
        PathList Read();
        void Write(PathList list);
    }
}
