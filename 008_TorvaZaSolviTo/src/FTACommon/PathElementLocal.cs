using System;
using System.IO;
using System.Runtime.InteropServices;

namespace TorvaZa.SolviTo.FTACommon {
    /// <summary>
    /// Represents an element in a FlexServerPath that references the local computer. 
    /// </summary>
    public class PathElementLocal : PathElement {

        /// <summary>
        /// Asks the shell to create the known folder if it does not exist yet, so the call can
        /// succeed on a fresh machine.
        /// </summary>
        private const uint KF_FLAG_CREATE = 0x00008000;
        [DllImport("shell32.dll", CharSet = CharSet.Unicode)]
        private static extern int SHGetKnownFolderPath(ref Guid rfid, uint dwFlags, IntPtr hToken, out System.Text.StringBuilder pszPath);
        private static Guid FOLDERID_PublicDocuments = new Guid("ED4824AF-DCE4-45A8-81E2-FC7965083634");

        /// <summary>
        /// Folder id used by SHGetFolderPath on systems older than major version 6, where
        /// SHGetKnownFolderPath is not available.
        /// </summary>
        private const int CSIDL_COMMON_DOCUMENTS = 46;
        private const uint SHGFP_TYPE_CURRENT = 0;
        [DllImport("shell32.dll", CharSet = CharSet.Unicode)]
        private static extern int SHGetFolderPath(IntPtr hwnd, int nFolder, IntPtr hToken, uint dwFlags, [Out] System.Text.StringBuilder pszPath);

    /// <summary>
        /// Special name for the folder on the local computer which FlexNet will treat
        /// specially as a removable drive, if it exists.
        /// </summary>
        public const string RemovableActivationsFolder = "Activations";
        /// <summary>
        /// Filled by Default on the first successful lookup and reused for the rest of the process.
        /// A failed lookup leaves it null, so the next call tries again.
        /// </summary>
        private static string preferredPathCache = null;


		/// <summary>
        /// Default Constructor
        /// </summary>
        public PathElementLocal () {
        }

        /// <summary>
        /// Member data constructor.
        /// </summary>
        /// <param name="text"></param>
        /// <param name="alias"></param>
        /// <param name="selected"></param>
        public PathElementLocal (string text, string alias, Boolean selected) : base(text, alias, selected) {
        }


        /// <summary>
        /// String Validator.
        /// </summary>
        /// <param name="path"></param>
        /// <returns></returns>
        public static PathElement.ValidationError ValidateLocalPath(string path) {
			// Every string is accepted here; local paths are only normalized later by Clean.
			return ValidationError.None;
        }

		/// <summary>
        /// Validates the string according to the rules.
        /// </summary>
        /// <param name="path">The path to test</param>
        /// <returns>a ValidationError or ValidationError.None if it passes.</returns>
        public override PathElement.ValidationError Validate (string path) {
            return ValidateLocalPath (path);
        }
        /// <summary>
        /// Creates a copy of itself. A deep copy.
        /// </summary>
        /// <returns></returns>
        public override PathElement Clone () {
            return new PathElementLocal {
                alias = this.alias,
                text  = this.text,
                selected = this.selected
            };
        }

        /// <summary>
        /// Static version of Clean.
        /// </summary>
        /// <param name="path">path to clean</param>
        /// <returns></returns>
        public static string LocalClean(string path) {
            // GetFullPath makes relative paths absolute against the current directory and throws
            // on null or malformed input. Trim runs first so that surrounding spaces do not become
            // part of the path.
            string clean = Path.GetFullPath(path.Trim());
            // Only the separator is trimmed after normalization. For example, "C:\Data\ " becomes
            // "C:\Data", so equal folders compare equal whether or not they end in a separator.
            return clean.TrimEnd(Path.DirectorySeparatorChar);
        }

        /// <summary>
        /// Cleans a local path and trims it of any extraneous whitespace or "/" "\" characters
        /// </summary>
        /// <param name="path">path to clean</param>
        /// <returns></returns>
        public override string Clean(string path) {
            return LocalClean(path);
        }

        /// <summary>
        /// Static version of EquivalentDestination.
        /// </summary>
        /// <param name="path1"></param>
        /// <param name="path2"></param>
        /// <returns></returns>
        public static bool IsEquivalentDestination(string path1, string path2) {
            // Both sides are cleaned and then compared without regard to case, in line with
            // Windows paths.
            return 0 == string.Compare(LocalClean(path1), LocalClean(path2), true);
        }

        /// <summary>
        /// Compares two local path elements for all intents and purposes as pointing to the same place.
        /// </summary>
        /// <param name="otherPath">other path</param>
        /// <returns>true if they point to the same place.</returns>
        public override bool EquivalentDestination(string otherPath) {
            return PathElementLocal.IsEquivalentDestination(this.Text, otherPath);
        }


        /// <summary>
        /// Returns true when the destination is equivalent.
        /// </summary>
        /// <param name="otherElement"></param>
        /// <returns></returns>
        public override bool EquivalentDestination(PathElement otherElement) {
            PathElementLocal localElement = otherElement as PathElementLocal;
            if (null != localElement) {
                // This overload compares the raw Text case-insensitively without cleaning, so
                // "C:\A\" and "C:\A" count as different here but equal in the string overload.
                return 0 == string.Compare (this.Text, localElement.Text, true);
            }
            // A server element never counts as the same destination as a local one.
            return false;
        }


        /// <summary>
        /// local. no Connection status.
        /// </summary>
        public override ConnectionStatusValue ConnectionStatus {
            get { 
                return ConnectionStatusValue.NotApplicable; 
            }
            // Local folders have no connection state, so assignments are ignored and the getter
            // always reports NotApplicable.
            set { // do nothing.
            }
        }

        /// <summary>
        /// local, no Server Status
        /// </summary>
        public override PathElement.ServerStatusValue ServerStatus {
            get {
                return ServerStatusValue.NotApplicable;
            }
            set { // do nothing.
            }
        }

        /// <summary>
        /// Tests a path according to whether this is the Default Local path.
        /// </summary>
        public static bool IsLocalDefaultPath(string pathToTest) {
            // Default ends with a separator (written as '\\'), so both paths are trimmed of it before comparing.
            string defaultPath = Path.GetFullPath(Default);
            return (defaultPath.TrimEnd(Path.DirectorySeparatorChar, '\\').ToLower() == Path.GetFullPath(pathToTest).TrimEnd(Path.DirectorySeparatorChar, '\\').ToLower());
        }

        /// <summary>
        /// Tests whether this path is the Local Default.
        /// </summary>
        public override bool IsLocalDefault {
            get {
                return IsLocalDefaultPath(Text);
            }
        }

		/// <summary>
		/// Public Documents plus "TorvaZa\Activations\". Returns null when the shell lookup fails,
		/// throws, or yields an empty string; callers must handle null.
		/// </summary>
		public static string Default {
            get {
                if (preferredPathCache != null)
                    return preferredPathCache;

                int result = 0;
                System.Text.StringBuilder outPath = null;
                try {
                    // Windows Vista and later report major version 6 or higher and use the
                    // known-folder API. Older systems use the CSIDL call with a caller-sized
                    // buffer.
                    if (Environment.OSVersion.Version.Major >= 6) {
                        result = SHGetKnownFolderPath(ref FOLDERID_PublicDocuments, KF_FLAG_CREATE, IntPtr.Zero, out outPath);
                    }
                    else {
                        // 512 characters is comfortably above MAX_PATH, which is the size
                        // SHGetFolderPath needs to write into.
                        outPath = new System.Text.StringBuilder(512); 
                        result = SHGetFolderPath(IntPtr.Zero, CSIDL_COMMON_DOCUMENTS, IntPtr.Zero, SHGFP_TYPE_CURRENT, outPath);
                    }

                    // A zero HRESULT means success. Only then is the returned text trusted and
                    // cached.
                    if (result == 0 && outPath != null) {
                        string stringPath = outPath.ToString();
                        if ( string.IsNullOrEmpty(stringPath) ) {
                            return null;
                        }
                        
                        // The trailing separator is kept. Comparisons such as IsLocalDefaultPath
                        // trim it before matching.
                        preferredPathCache = Path.Combine (stringPath, "TorvaZa\\Activations\\");
                    }
                } catch (Exception) {
                }
                return preferredPathCache;
            }
        }

        //
        // Dongle In Place
        //

        /// <summary>
        /// local. is hidden element path.
        /// </summary>
        public override bool IsHiddenElement {
            get {
                // Same comparison as IsLocalDefaultPath, but against the fixed hidden dongle
                // folder.
                string defaultPath = Path.GetFullPath(HiddenDongleFolder);
                return (defaultPath.TrimEnd(Path.DirectorySeparatorChar).ToLower() == Path.GetFullPath(Text).ToLower());
            }
        }

        /// <summary>
        /// Returns the hidden dongle folder
        /// </summary>
        public static string HiddenDongleFolder {
            get {
                return PathElementLocal.hiddenDongleFolder;
            }
        }
        
        /// <summary>
        /// Computed once at type load, under CommonApplicationData, with no trailing separator.
        /// </summary>
        private static string hiddenDongleFolder = string.Format("{0}\\TorvaZa\\Dongle", Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData));

    }
}
