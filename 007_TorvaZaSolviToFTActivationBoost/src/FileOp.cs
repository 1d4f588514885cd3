/*
 * Performs file operations on activation files and reports results as status enums rather than
 * exceptions: write, read, delete, rename, listing .lic files, and copying with collision
 * renaming. Each public method maps expected exceptions to specific statuses, and most also fall
 * back to Failure. WriteFile first calls CheckAndCreatePath. That method checks length and
 * rootedness, creates a missing folder, tries to set ACL rules on it, and proves the folder is
 * writable with a temporary file. Reads and writes are capped at MaxFileSize.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Security.AccessControl;
using System.IO;
using System.Security;

namespace TorvaZa.SolviTo.FTActivationBoost
{
    class FileOp : IFileOp
    {
        /// <summary>
        /// 1048576 bytes is 1024 * 1024, the size limit for both ReadFile and WriteFile.
        /// </summary>
        private const long MaxFileSize = 1048576;

        private ITrace tracer;
        public FileOp(ITrace tracer)
        {
            this.tracer = tracer;
        }

        public WriteStatus WriteFile(string path, string fileName, byte[] data, bool isAppendMode)
        {
            // This is checked before anything touches the disk, so oversized data never causes the
            // folder to be created.
            if (data.Length > MaxFileSize)
            {
                return WriteStatus.MaxFileLengthExceeded;
            }

            WriteStatus status = CheckAndCreatePath(path);
            if (status != WriteStatus.Success)
            {
                return status;
            }

            string filePath = Path.Combine(path, fileName);
            try
            {
                FileStream fs = null;
                // Append mode opens the file and seeks to its end. If either step throws, fs is
                // reset to null, and the code falls back to File.Create, which truncates.
                if (isAppendMode)
                {
                    try
                    {
                        fs = File.OpenWrite(filePath);
                        fs.Seek(0, SeekOrigin.End);
                    }
                    catch
                    {
                        fs = null;
                    }
                }
                if (fs == null)
                {
                    fs = File.Create(filePath);
                }
                using (fs)
                {
                    fs.Write(data, 0, data.Length);
                }

            }
            catch (UnauthorizedAccessException)
            {
                return WriteStatus.AccessDenied;
            }
            catch (PathTooLongException)
            {
                return WriteStatus.TooLong;
            }
            catch
            {
                return WriteStatus.Failure;
            }
            return WriteStatus.Success;
        }

        /// <summary>
        /// File.Delete does not throw for a missing file, so a missing file in an existing folder
        /// reports Success; only a missing folder gives NotFound.
        /// </summary>
        public DeleteRenameStatus DeleteFile(string path, string fileName)
        {
            try
            {
                string filePath = Path.Combine(path, fileName);
                File.Delete(filePath);
            }
            catch (DirectoryNotFoundException)
            {
                return DeleteRenameStatus.NotFound;
            }
            catch (NotSupportedException)
            {
                return DeleteRenameStatus.Invalid;
            }
            catch (PathTooLongException)
            {
                return DeleteRenameStatus.TooLong;
            }
            catch (IOException)
            {
                // DirectoryNotFoundException and PathTooLongException derive from IOException, so
                // they must be caught before this clause; what remains here, such as a file held
                // open elsewhere, reports InUse.
                return DeleteRenameStatus.InUse;
            }
            catch (UnauthorizedAccessException)
            {
                return DeleteRenameStatus.AccessDenied;
            }
            return DeleteRenameStatus.Success;
        }

        /// <summary>
        /// Renames within the same folder. If newFileName already exists, File.Move throws
        /// IOException, which is reported as InUse.
        /// </summary>
        public DeleteRenameStatus RenameFile(string path, string fileName, string newFileName)
        {
            try
            {
                string filePath = Path.Combine(path, fileName);
                string newFilePath = Path.Combine(path, newFileName);
                File.Move(filePath, newFilePath);
            }
            catch (DirectoryNotFoundException)
            {
                return DeleteRenameStatus.NotFound;
            }
            catch (FileNotFoundException)
            {
                return DeleteRenameStatus.NotFound;
            }
            catch (NotSupportedException)
            {
                return DeleteRenameStatus.Invalid;
            }
            catch (PathTooLongException)
            {
                return DeleteRenameStatus.TooLong;
            }
            catch (IOException)
            {
                return DeleteRenameStatus.InUse;
            }
            catch (UnauthorizedAccessException)
            {
                return DeleteRenameStatus.AccessDenied;
            }
            return DeleteRenameStatus.Success;
        }

        public ReadStatus ReadFile(string path, string fileName, out byte[] data)
        {
            data = null;
            try
            {
                string filePath = Path.Combine(path, fileName);
                FileInfo fi = new FileInfo(filePath);
                // The size is checked before reading. FileInfo.Length throws FileNotFoundException
                // for a missing file, which is reported as NotFound below.
                if (fi.Length > MaxFileSize)
                {
                    return ReadStatus.MaxFileLengthExceeded;
                }
                // This cannot overflow, because the length has already been checked to be at most
                // 1048576.
                int fileSize = Convert.ToInt32(fi.Length);
                using (FileStream fs = File.OpenRead(filePath))
                using (BinaryReader reader = new BinaryReader(fs))
                {
                    data = reader.ReadBytes(fileSize);
                }
            }
            catch (UnauthorizedAccessException)
            {
                return ReadStatus.AccessDenied;
            }
            catch (SecurityException)
            {
                return ReadStatus.AccessDenied;
            }
            catch (PathTooLongException)
            {
                return ReadStatus.TooLong;
            }
            catch (NotSupportedException)
            {
                return ReadStatus.Invalid;
            }
            catch (DirectoryNotFoundException)
            {
                return ReadStatus.NotFound;
            }
            catch (FileNotFoundException)
            {
                return ReadStatus.NotFound;
            }
            catch (ArgumentException)
            {
                return ReadStatus.Invalid;
            }
            catch
            {
                return ReadStatus.Failure;
            }
            return ReadStatus.Success;
        }

        public EnumStatus EnumerateActivationFiles(string path, out IEnumerable<string> fileNames)
        {
            // Starts as an empty array, so callers get an empty sequence rather than null on every
            // failure; on success it holds the full paths returned by GetFiles.
            fileNames = new string[] { };
            try
            {
                fileNames = Directory.GetFiles(path, "*.lic", SearchOption.TopDirectoryOnly);
            }
            catch (UnauthorizedAccessException)
            {
                return EnumStatus.AccessDenied;
            }
            catch (DirectoryNotFoundException)
            {
                return EnumStatus.NotFound;
            }
            catch (SecurityException)
            {
                return EnumStatus.AccessDenied;
            }
            catch (PathTooLongException)
            {
                return EnumStatus.TooLong;
            }
            catch (ArgumentException)
            {
                return EnumStatus.Invalid;
            }
            catch
            {
                return EnumStatus.Failure;
            }
            return EnumStatus.Success;
        }

        /// <summary>
        /// Compares sizes first, then byte by byte. FileMode.Open throws if either file is missing,
        /// so the only caller uses it after File.Exists.
        /// </summary>
        private bool AreFilesIdentical(string file1, string file2)
        {
            //compare the file contents
            using (FileStream fs1 = new FileStream(file1, FileMode.Open))
            using (FileStream fs2 = new FileStream(file2, FileMode.Open))
            {
                // Check the file sizes. If they are not the same, 
                // the files are not the same.
                if (fs1.Length != fs2.Length)
                {
                    return false;
                }

                // Read and compare a byte from each file until
                // either a non-matching set of bytes is found or  
                // until the end of file1 is reached.
                for (long i = 0, j = fs2.Length; i < j; i++)
                {
                    if (fs1.ReadByte() != fs2.ReadByte())
                    {
                        return false;
                    }
                }
            }//The using block automatically calls fs1.Close() and fs2.Close() and also disposes of the object
            return true;
        }

        /// <summary>
        /// Copies without overwriting. If the target exists with identical content, nothing is
        /// copied and fileNameOut names the existing file. Otherwise it tries numbered names: if
        /// "a.lic" exists and differs, it tries "a-1.lic", then "a-2.lic", and so on. An identical
        /// "a-1.lic" also ends in Success with that name.
        /// </summary>
        public CopyStatus CopyFile(string fileName, string fromPath, string toPath, out string fileNameOut)
        {
            fileNameOut = fileName;
            try
            {
                string fromFilePath = Path.Combine(fromPath, fileName);
                string toFilePath = Path.Combine(toPath, fileName);

                //Keep making names for copies until we find a match. There are
                //more elegant ways to do this, but the filename collisions that
                //cause them to exist at all should be rare, so we'll keep this
                //algorithm simple.

                int copyIndex = 1;
                while (File.Exists(toFilePath))
                {
                    if (AreFilesIdentical(fromFilePath, toFilePath))
                    {
                        //No need to copy because the file we're copying to is the same one we're copying.
                        return CopyStatus.Success;
                    }

                    string extension = Path.GetExtension(fileName);
                    string filenameNoExtension = Path.GetFileNameWithoutExtension(fileName);
                    // The suffix is built from the original name each time, so candidates run a-1,
                    // a-2 rather than a-1-2.
                    fileNameOut = string.Format("{0}-{1}{2}", filenameNoExtension, copyIndex, extension);
                    toFilePath = Path.Combine(toPath, fileNameOut);
                    copyIndex++;
                }

                // With overwrite false, a file created between the Exists check and the copy
                // raises IOException, which falls to the final catch and returns Failure.
                File.Copy(fromFilePath, toFilePath, false);
                tracer.Trace("FileOp.CopyFile copying \"{0}\" to \"{1}\"", fromFilePath, toFilePath);
            }
            catch (UnauthorizedAccessException)
            {
                return CopyStatus.AccessDenied;
            }
            catch (DirectoryNotFoundException)
            {
                return CopyStatus.NotFound;
            }
            catch (FileNotFoundException)
            {
                return CopyStatus.NotFound;
            }
            catch (SecurityException)
            {
                return CopyStatus.AccessDenied;
            }
            catch (PathTooLongException)
            {
                return CopyStatus.TooLong;
            }
            catch (NotSupportedException)
            {
                return CopyStatus.Invalid;
            }
            catch (ArgumentException)
            {
                return CopyStatus.Invalid;
            }
            catch
            {
                return CopyStatus.Failure;
            }
            return CopyStatus.Success;
        }

        /// <summary>
        /// Throws ArgumentException only for a null or empty path; every other problem comes back
        /// as a WriteStatus.
        /// </summary>
        public static WriteStatus CheckAndCreatePath(string path)
        {
            if (string.IsNullOrEmpty(path))
            {
                throw new ArgumentException();
            }
            // The limit is 179 chars, or 180 when the path ends in a separator, so the trailing
            // separator is not counted: a 180-char path passes only if its last char is the
            // separator.
            int maxIndex = (path.EndsWith(Path.DirectorySeparatorChar.ToString())) ? 180 : 179;
            if (path.Length > maxIndex)
            {
                return WriteStatus.TooLong;
            }
            try
            {
                // Relative paths give NotAbsolute; an ArgumentException from IsPathRooted, such as
                // for invalid characters, gives Invalid.
                if (!Path.IsPathRooted(path))
                {
                    return WriteStatus.NotAbsolute;
                }
            }
            catch (ArgumentException)
            {
                return WriteStatus.Invalid;
            }

            // check to see if the path exists
            bool exists = false;
            try
            {
                // If the existence check throws, the folder is treated as missing and creation is
                // attempted.
                exists = Directory.Exists(path);
            }
            catch
            {
            }

            // if not, try to create it
            if (!exists)
            {
                try
                {
                    // IOException and unlisted exceptions are ignored here; the writability check
                    // below then decides the result.
                    Directory.CreateDirectory(path);
                }
                catch (UnauthorizedAccessException)
                {
                    return WriteStatus.DoesntExistAndCantCreate;
                }
                catch (ArgumentException)
                {
                    return WriteStatus.Invalid;
                }
                catch (DirectoryNotFoundException)
                {
                    return WriteStatus.Invalid;
                }
                catch (NotSupportedException)
                {
                    return WriteStatus.Invalid;
                }
                catch (PathTooLongException)
                {
                    return WriteStatus.TooLong;
                }
                catch (IOException)
                {
                }
                catch
                {
                }

                // try to set up permissions on the newly created directory
                try
                {
                    // This runs only when the folder was not found before, and ACL failures are
                    // ignored. Users get an explicit full-control allow plus a deny for three
                    // rights; deny entries are evaluated before allow entries, so those three stay
                    // denied.
                    DirectorySecurity dSecurity = Directory.GetAccessControl(path);
                    if (dSecurity != null)
                    {
                        dSecurity.AddAccessRule(new FileSystemAccessRule(@"BUILTIN\Users", FileSystemRights.FullControl, AccessControlType.Allow));
                        dSecurity.AddAccessRule(new FileSystemAccessRule(@"BUILTIN\Users", FileSystemRights.AppendData | FileSystemRights.ExecuteFile | FileSystemRights.ChangePermissions, AccessControlType.Deny));
                        Directory.SetAccessControl(path, dSecurity);
                    }
                }
                catch
                {
                }
            }

            // writability check: write a temp file into the particular folder and then delete it
            string tempFile = Path.Combine(path, "temp_" + Guid.NewGuid().ToString("N") + ".txt");
            // Declared outside the try so that the finally block can close the writer before
            // deleting the file; a failed delete is ignored. The GUID in the name keeps the probe
            // from clashing with existing files.
            StreamWriter writer = null;
            try
            {
                writer = File.CreateText(tempFile);
                writer.WriteLine("...");
                writer.Flush();
            }
            catch (UnauthorizedAccessException)
            {
                return WriteStatus.AccessDenied;
            }
            catch (ArgumentException)
            {
                return WriteStatus.Invalid;
            }
            catch (PathTooLongException)
            {
                return WriteStatus.TooLong;
            }
            catch (DirectoryNotFoundException)
            {
                return WriteStatus.Invalid;
            }
            catch (NotSupportedException)
            {
                return WriteStatus.Invalid;
            }
            catch (IOException)
            {
                // Any other I/O failure while writing the probe is reported as AccessDenied.
                return WriteStatus.AccessDenied;
            }
            finally
            {
                if (writer != null)
                {
                    writer.Close();
                }
                try
                {
                    File.Delete(tempFile);
                }
                catch (Exception)
                {
                }
            }
            return WriteStatus.Success;
        }
    }
}
