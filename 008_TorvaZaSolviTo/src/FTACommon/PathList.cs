using System;
using System.IO;
using System.Text;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;

namespace TorvaZa.SolviTo.FTACommon {

    /// <summary>
    /// Class for our own purposes represents a list of FlexServerPath ojects.
    /// Inherits members from List, and adds its own Add that filters out hidden elements.
    /// </summary>
    public class PathList : List<PathElement> {
        // bug fix for issue XQCR00398578
        private string baseVersion;	// keep track of the build number of the software that found this dongle.

        public string BaseVersion {
            get {
                return baseVersion;
            }
            set {
                baseVersion = value;
            }
        }


        /// <summary>
        /// The version is adopted only when both lists describe the same paths, so a changed path
        /// list never inherits a stale version.
        /// </summary>
        public void UpdateBaseVersionFromEquivalentPathList (PathList other) {
            if (false == this.IsEquivalent(other)) {
                return;
            }
            this.BaseVersion = other.BaseVersion;
        }

        /// <summary>
        /// Constructor for a new path list. Better than a generic list for our purposes.
        /// </summary>
        public PathList() : base () {}

        /// <summary>
        /// Copy constructor.
        /// </summary>
        public PathList (PathList other) : base(other) {
            // List<T>(IEnumerable) copies the element references, not the elements, so both lists
            // share the same PathElement objects. Use Clone for independent elements.
            this.BaseVersion = other.BaseVersion;
        }

        /// <summary>
        /// True iff both path lists are tantamount to the same.
        /// </summary>
        /// <param name="other"></param>
        /// <returns></returns>
        public bool IsEquivalent (PathList other) {
            if (null == other) {
                return false;
            }

            // Order matters: the same elements in a different order are not equivalent.
            if (this.Count != other.Count) {
                return false;
            }

            for (int i = 0; i < this.Count; ++i) {
                // Alias is compared with ordinal, case-sensitive string equality, while
                // destinations are compared with each type's own rule.
                if (this[i].Alias != other[i].Alias) {
                    return false;
                }
                if (this[i].Selected != other[i].Selected) {
                    return false;
                }
                if (false == this[i].EquivalentDestination (other[i])) {
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Determines whether the path is selected, but has only the default path in it.
        /// </summary>
        public bool IsLocalPathJustDefault () {
            // Ignores the Selected flag and server elements. Returns false when there are no local
            // elements or when any local element is not the default.
            bool local = false;
            
            foreach (PathElement path in this) {
                if (path is PathElementLocal) {
                    if (path.IsLocalDefault) {
                        local = true;
                    } else {
                        return false;
                    }
                }
            }
            return local;
        }

        /// <summary>
        /// Returns true when a server restart will be required if the proposed path is set.
        /// </summary>
        public bool WouldRequireServerRestart (PathList proposedPath) {
            // compare local paths only.
            // server restart is required if anything moves....removed...added..changed position..or selected/deselected.

            // vest the local paths into a new list.
            PathList thisLocalPath = new PathList();
            // Only selected local folders count. Server changes never require a restart by this
            // test.
            foreach (PathElement path in this) {
                if (path is PathElementLocal && path.Selected) {
                    // Goes through the params Add, so the hidden dongle folder is dropped from
                    // both sides before they are compared.
                    thisLocalPath.Add (path); // takes a parameter array: x.Add (p1,p2,p3) is valid.
                }
            }

            // vest the proposed local paths into a new list.
            PathList proposedLocalPath = new PathList();
            foreach (PathElement path in proposedPath) {
                if (path is PathElementLocal && path.Selected) {
                    proposedLocalPath.Add (path); // takes a parameter array: x.Add (p1,p2,p3) is valid.
                }
            }

            // If the vested paths are not the same number long they cannot be equivalent.
            if (thisLocalPath.Count != proposedLocalPath.Count) {
                // Any folder added or removed changes the count, and a change in count alone means
                // a restart.
                return true;
            }

            // For each in this, make sure it points to the same thing as the proposed path.
            int i = 0;
            foreach (PathElement path in thisLocalPath) {
                // Compared position by position, so a reordering with the same folders still needs
                // a restart.
                if (false == path.EquivalentDestination (proposedLocalPath[i])) {
                    return true;
                }
                ++i;
            }

            return false;   // I guess nothing moved around.
        }

        /// <summary>
        /// Filter for only the paths whose Selected property is set to true.
        /// </summary>
        public PathList Selected {
            get {
                PathList result = new PathList();
                // Builds a new list holding the same element objects; BaseVersion is not carried
                // over.
                result.AddRange (this.FindAll (delegate(PathElement path) {
                    return path.Selected;
                }));
                return result;
            }
        }

        /// <summary>
        /// Filter for only the paths whose Selected property is set to false.
        /// </summary>
        public PathList Unselected {
            get {
                PathList result = new PathList();
                result.AddRange (this.FindAll (delegate(PathElement path) {
                    return !path.Selected;
                }));
                return result;
            }
        }
        
        /// <summary>
        /// Creates a copy of itself.
        /// </summary>
        public PathList Clone () {
            PathList clonedPath = new PathList();
            clonedPath.baseVersion = this.baseVersion;
            // Each element is cloned and added through Add, so a hidden dongle element in the
            // source is left out of the clone.
            this.ForEach (element =>
                clonedPath.Add (element.Clone()));
            return clonedPath;
        }

        /// <summary>
        /// Adds the paths, leaving out the hidden dongle path.
        /// </summary>
        /// <param name="paths"></param>
        public void Add (params PathElement[] paths) {
            // Shadows List.Add for PathElement arguments. Calls through a List<PathElement>
            // reference reach base.Add and skip this filter.
            foreach (PathElement path in paths) {
                // exclude hidden dongle path
                if (false == path.IsHiddenElement)
                    base.Add (path);
            }
        }

        /// <summary>
        /// Formats this list with semicolons appropriately for use
        /// as an environmental variable.
        /// </summary>
        public string FullPath {
            get {
                StringBuilder result = new StringBuilder();

                foreach (PathElement element in this) {
                    // Unselected and empty entries are left out, and ";" only goes between items,
                    // so there is never a leading or trailing separator.
                    if (element.Selected && element.Text.Length > 0) {
                        if (result.Length > 0) {
                            result.Append (';');
                        }

                        // Servers get the "@" prefix that the setter uses to tell them from
                        // folders. Text that already holds an "@", such as "27000@host", is
                        // written as is.
                        if (element is PathElementServer && !element.Text.Contains("@")) {
                            result.Append ('@');
                        }
                        result.Append (element.Text);
                    }
                }
                return result.ToString();
            }
            set {
                this.Clear();
                // Empty segments such as ";;" are skipped. A null value throws before the list is
                // built, but only after Clear has emptied it.
                string[] arrayOfPaths = value.Split (new char[] { ';' }, StringSplitOptions.RemoveEmptyEntries);
                foreach (string path in arrayOfPaths) {
                    // The order of checks decides the type: "@" first, then "port@host", and
                    // anything else is a local folder.
                    if (path.StartsWith ("@")) {
                        // server
                        if (path.Length > 1) {
                            string serverName = path.Remove(0, 1);  // take off the @
                            PathElementServer server = new PathElementServer();
                            // Entries that fail validation are dropped silently, so the list can
                            // end up shorter than the string.
                            if (PathElement.ValidationError.None == server.Validate (serverName)) {
                                server.Text = serverName;
                                this.Add (server);
                            }
                        }
                    } else if (IsPortAtHostFormat(path)) {
                        PathElementServer server = new PathElementServer();
                        if (PathElement.ValidationError.None == server.Validate(path)) {
                            server.Text = path;
                            this.Add(server);
                        }
                    } else {
                        // local
                        PathElementLocal local = new PathElementLocal();
                        if (PathElement.ValidationError.None == local.Validate (path)) {
                            local.Text = path;
                            this.Add (local);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// The hidden dongle folder always goes last, and a blank path yields the folder alone
        /// rather than ";folder".
        /// </summary>
        private string AppendHiddenDongleFolder (string path) {
            if (null == path) path = string.Empty;
            if (path.Trim().Length > 0) {
                return string.Format("{0};{1}", path, PathElementLocal.HiddenDongleFolder);
            } else {
                return PathElementLocal.HiddenDongleFolder;
            }
        }


        /// <summary>
        /// Provides a path string that includes the Hidden Dongle path.
        /// </summary>
        public string FullPathForFLEXnet {
            get {
                return AppendHiddenDongleFolder (this.FullPath);
            }
        }

        /// <summary>
        /// Provides a path string that includes all the local paths selected plus the paths 
        /// for removable drives with Activations folders.
        /// </summary>
        /// <param name="removablePaths">A list of removable drive paths</param>
        /// <returns>List of local paths including any passed in removable paths</returns>
        internal List<string> LocalPathForRehost (IEnumerable<string> removablePaths) {
            List<string> paths = new List<string>();
            // Session library requires that these be in the path list as well
            foreach (PathElement element in this) {
                // Selected non-empty entries of any type other than server are kept, followed by
                // the removable paths in the order given.
                if (!(element is PathElementServer) && element.Selected && element.Text.Length > 0) {
                    paths.Add (element.Text);
                }
            }
            foreach (string removable in removablePaths) {
                paths.Add (removable);
            }
            return paths;
        }

        /// <summary>
        /// Returns true if the drive letter comes after C:
        /// </summary>
        public static bool IsPossiblyRemovableDrive (string driveName) {
            // skip drives A: drive and C: drive
            char driveLetter = driveName.ToUpper()[0];
            // Only compares letters. For example, "D:\" passes and "C:\" does not; the real drive
            // type is checked by the caller.
            return (driveLetter > 'C');
        }

        /// <summary>
        /// Returns the removable drives that are ready.
        /// </summary>
        /// <returns>DriveInfo list</returns>
        public static IEnumerable<DriveInfo> GetRemovableDrives () {
            List<DriveInfo> driveInfoList = new List<DriveInfo>();
            DriveInfo[] driveInfos = DriveInfo.GetDrives ();
            foreach (DriveInfo driveInfo in driveInfos) {
                // The letter filter runs first, so DriveType and IsReady are never queried for A:
                // to C:.
                if (IsPossiblyRemovableDrive(driveInfo.Name) &&
                    DriveType.Removable == driveInfo.DriveType &&
                    driveInfo.IsReady)
                    driveInfoList.Add (driveInfo);
            }
            return driveInfoList;
        }
        /// <summary>
        /// Returns list of paths, including removable paths
        /// </summary>
        public List<string> LocalPathForRehost () {
            // make removable paths list of removable paths only
            List<string> removablePaths = new List<string>();

            IEnumerable<DriveInfo> drives = GetRemovableDrives ();
            foreach (DriveInfo driveInfo in drives) {
                // For example, "E:\" becomes "E:\Activations"; only drives where that folder
                // exists are added.
                string possibleRemovablePath = Path.Combine(driveInfo.Name, PathElementLocal.RemovableActivationsFolder);
                if (Directory.Exists(possibleRemovablePath)) {
                    removablePaths.Add (possibleRemovablePath);
                }
            }

            // add our removable paths to list of local paths
            return LocalPathForRehost (removablePaths);
        }

        private bool IsPortAtHostFormat (string elementString) {

            if (string.IsNullOrEmpty(elementString)) {
                return false;
            }

            // Any colon rules out the port form, so IPv6 hosts and entries such as "C:\x" are
            // treated as something else.
            if (elementString.Contains (":")) {
                return false;   // ipv6 is too confusing
            }

            // Needs exactly one "@", as in "27000@host"; "a@b@c" is rejected.
            string[] parts = elementString.Split ('@');
            if (2 != parts.Length) {
                return false;
            }

            try {
                // NumberStyles.None rejects signs, spaces and separators; a non-numeric or
                // overflowing value throws and falls through to false.
                int port = int.Parse(parts[0], NumberStyles.None); // don't allow any thousand separators or symbols.
                if ( port >= PathElementServer.MinFLEXPort && port <= PathElementServer.MaxFLEXPort ) {
                    return true;
                }
            } catch {
            }

            return false;
        }
	}
}
