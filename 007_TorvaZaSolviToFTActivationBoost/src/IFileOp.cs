using System.Collections.Generic;

namespace TorvaZa.SolviTo.FTActivationBoost
{
    /// <summary>
    /// The file calls of the commands, so that a substitute file system can be given.
    /// </summary>
    interface IFileOp
    {
        WriteStatus WriteFile(string path, string fileName, byte[] data, bool isAppendMode);
        ReadStatus ReadFile(string path, string fileName, out byte[] data);
        DeleteRenameStatus DeleteFile(string path, string fileName);
        DeleteRenameStatus RenameFile(string path, string fileName, string newFileName);
        EnumStatus EnumerateActivationFiles(string path, out IEnumerable<string> fileNames);
        CopyStatus CopyFile(string fileName, string fromPath, string toPath, out string fileNameOut);
    }
}
