namespace TorvaZa.SolviTo.FTActivationBoost
{
    /// <summary>
    /// The registry calls of the commands and path stores, so that a substitute registry can be given.
    /// </summary>
    public interface IRegistryOp
    {
        object HKLMRead(string keyPath, string valueName);
        void HKLMWrite(string keyPath, string valueName, string value, string kind, bool noCreate);
        void HKLMRecursiveDelete(string keyPath);
        void SetFileAssociations(bool respectRegistry, string regKeyFileExt, string fileTypeIdentifier, string openerProgram, string iconResource);
    }
}
