/*
 * Wraps registry access: reading, writing and tree-deleting under HKEY_LOCAL_MACHINE, and
 * registering a file extension with an icon and open command under HKEY_CLASSES_ROOT. Each method
 * opens its keys and closes them before returning, so no registry handle outlives a call.
 * SetFileAssociations clears the per-user Explorer choice for the extension before it writes the
 * class entries.
 */
using System;
using System.ServiceProcess;
using TorvaZa.SolviTo.FTACommon;
using Microsoft.Win32;



namespace TorvaZa.SolviTo.FTActivationBoost
{
    /// <summary>
    /// Event data that carries only the subkey string given to its constructor and exposes it
    /// read-only.
    /// </summary>
    public class RegMonitorEventArgs : EventArgs
    {
        string subKey;
        public string SubKey { get { return subKey; } }

        public RegMonitorEventArgs(string subKey)
        {
            this.subKey = subKey;
        }
    }

    
    public class RegistryOp : IRegistryOp
    {

        /// <summary>
        /// Returns null when the key is missing; otherwise whatever GetValue gives for the value
        /// name, which is null when that value is absent. The key is opened read-only and closed in
        /// the finally block even if GetValue throws.
        /// </summary>
        public object HKLMRead(string keyPath, string valueName)
        {
            RegistryKey key = null;
            try
            {
                key = Registry.LocalMachine.OpenSubKey(keyPath, RegistryKeyPermissionCheck.ReadSubTree);
                if (null == key)
                {
                    return null;
                }
                return key.GetValue(valueName);
            }
            finally
            {
                if (null != key)
                {
                    key.Close();
                }
            }
        }

        /// <summary>
        /// With noCreate the key must already exist, because OpenSubKey returns null for a missing
        /// key and the method then throws; without it CreateSubKey builds any missing keys along
        /// the path. Only "REG_SZ" and "REG_DWORD" are accepted as kinds; any other kind throws
        /// ArgumentException and nothing is written.
        /// </summary>
        public void HKLMWrite(string keyPath, string valueName, string value, string kind, bool noCreate)
        {
            RegistryKey key = null;
            try
            {
                if (noCreate)
                {
                    key = Registry.LocalMachine.OpenSubKey(keyPath, RegistryKeyPermissionCheck.ReadWriteSubTree);
                }
                else
                {
                    key = Registry.LocalMachine.CreateSubKey(keyPath, RegistryKeyPermissionCheck.ReadWriteSubTree);
                }
                if (null == key)
                {
                    throw new Exception("nullreturn");
                }
                switch (kind)
                {
                    case "REG_SZ":
                        key.SetValue(valueName, value, RegistryValueKind.String);
                        break;

                    case "REG_DWORD":
                        // The conversion throws for text that is not a whole number in the
                        // unsigned 32-bit range, so input such as "abc" or "-1" stops the method
                        // before SetValue runs.
                        Convert.ToUInt32(value);    // ensure it's an integer
                        key.SetValue(valueName, value, RegistryValueKind.DWord);
                        break;

                    default:
                        throw new ArgumentException("Unexpected value type.");
                }
            }
            finally
            {
                if (null != key)
                {
                    key.Close();
                }
            }
         }

        /// <summary>
        /// Deletes the named key and all its subkeys by opening the parent and deleting the last
        /// path segment from there; for example "SOFTWARE\A\B" opens "SOFTWARE\A" and deletes "B".
        /// A path with no backslash, or whose last backslash is its first character, is left alone,
        /// as is a path whose parent key does not exist.
        /// </summary>
        public void HKLMRecursiveDelete(string keyPath)
        {
            if (null == keyPath)
            {
                throw new ArgumentNullException();
            }

            int i = keyPath.LastIndexOf('\\');
            if (i < 1)
            {
                return;
            }
            string subpath = keyPath.Substring(0, i);
            if (subpath.Length < 1)
            {
                return;
            }
            string subkey = keyPath.Substring(i + 1);

            try
            {
                using( RegistryKey key = Registry.LocalMachine.OpenSubKey(subpath, RegistryKeyPermissionCheck.ReadWriteSubTree))
                {
                    // DeleteSubKeyTree throws ArgumentException when the subkey is missing, and
                    // the catch below swallows it, so deleting an absent key is not an error.
                    if (null != key) { key.DeleteSubKeyTree(subkey); }
                }
            }
            catch (ArgumentException)   // subkey missing
            {
            }
        }

        /*
         * Since we are ASSOC'ing file extensions that already exist, there is a
         * chance that the file extension is being overidden under the per-user
         * Explorer\FileExts key. That key takes precedence over HKCR\.extension.
         * We can't tell if the system has such an override, but removing it will
         * help ensure our freshly installed association is used. It is safe to
         * do this before our install.
         */
        public void DeletePerUserOverride(string extension)
        {
            try
            {
                // UserChoice is deleted only on OS major version 6 or later; on older versions
                // nothing happens. Any failure, such as the key not existing, is swallowed so
                // association setup still goes on.
                if (Environment.OSVersion.Version.Major >= 6)
                {
                    Registry.CurrentUser.DeleteSubKey(String.Format(@"Software\Microsoft\Windows\CurrentVersion\Explorer\FileExts\{0}\UserChoice", extension));
                }
            }
            catch { }
        }

        /// <summary>
        /// The extension's default value names fileTypeIdentifier, and that class's
        /// shell\open\command default holds openerProgram. Both the command and the optional icon
        /// are stored as expandable strings, so environment variables in them expand when read.
        /// </summary>
        public void SetFileAssociations(bool respectRegistry, string regKeyFileExt, string fileTypeIdentifier, string openerProgram, string iconResource)
        {
            DeletePerUserOverride(regKeyFileExt);

            // this regkey may already exist (there is at least one well-known product class set that we need to override)
            RegistryKey key = null;
            // With respectRegistry an existing extension key makes the method return without
            // writing anything, although the per-user override has already been removed; an
            // exception while checking is ignored and the association is written.
            if (respectRegistry)
            {
                try
                {
                    key = Registry.ClassesRoot.OpenSubKey(regKeyFileExt);
                    if (null != key)
                    {
                        return;
                    }
                }
                catch { }
                finally
                {
                    if (null != key)
                    {
                        key.Close();
                    }
                }
            }

            RegistryKey subkey1 = null;
            RegistryKey subkey2 = null;
            RegistryKey subkey3 = null;
            try
            {
                subkey1 = Registry.ClassesRoot.CreateSubKey(regKeyFileExt, RegistryKeyPermissionCheck.ReadWriteSubTree);
                subkey1.SetValue("", fileTypeIdentifier);

                if (null != iconResource)
                {
                    subkey2 = Registry.ClassesRoot.CreateSubKey(fileTypeIdentifier + @"\DefaultIcon", RegistryKeyPermissionCheck.ReadWriteSubTree);
                    subkey2.SetValue("", iconResource, RegistryValueKind.ExpandString);
                }

                subkey3 = Registry.ClassesRoot.CreateSubKey(fileTypeIdentifier + @"\shell\open\command", RegistryKeyPermissionCheck.ReadWriteSubTree);
                subkey3.SetValue("", openerProgram, RegistryValueKind.ExpandString);
            }
            finally
            {
                if (null != subkey1)
                {
                    subkey1.Close();
                }
                if (null != subkey2)
                {
                    subkey2.Close();
                }
                if (null != subkey3)
                {
                    subkey3.Close();
                }
            }
        }

    }
}
