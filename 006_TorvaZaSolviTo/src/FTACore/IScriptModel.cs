/*
 * Declares the part of the Model that script code reaches: the version, the activation folder, the
 * search path, borrowing, returning and shutdown. Unlike IToolModel, it writes the path through
 * MeteredWriteSearchPath.
 */
using TorvaZa.SolviTo.FTACommon;

namespace TorvaZa.SolviTo.FTACore
{
    /// <summary>
    /// What FTAScript reaches of the Model.
    /// </summary>
    interface IScriptModel
    {
        string FTACoreVersion { get; }
        string LocalActivationFolder { get; }
        PathList GetSearchPathCopy();
        void MeteredWriteSearchPath(PathList pathList);
        void BorrowFeature(FeatureInfo feature, BorrowParameters borrowParameters);
        void ReturnFeature(FeatureInfo feature);
        void Shutdown();
    }
}
