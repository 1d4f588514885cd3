/*
 * Keeps the rich client search path as numbered subkeys under ClientSearchPath in HKLM and mirrors
 * it into the client and server FLEXnet stores. The constructor loads the rich path into a cache,
 * then merges in the client and server FLEXnet paths, writing back only when the merged result
 * differs. Read serves the cache and stamps each fresh load with a version taken from the current
 * UTC ticks. Write accepts only a list that carries the cached version, writes all three stores
 * and reloads, so a list read before that write is then rejected.
 */
using System;
using TorvaZa.SolviTo.FTACommon;   // for PathList and PathElement

namespace TorvaZa.SolviTo.FTActivationBoost
{
    internal class SearchPathStore : ISearchPathStore
    {
        const string PathFormatString = @"SOFTWARE\Fenlevio Software\SolviTo Activation\{0}\{1}";
        const string RichSearchPathRegKey = "ClientSearchPath";

        Broadcast broadcast;
        ITrace tracer;
        PathSync pathSync;
        ClientSearchPathStore clientStore;
        ServerSearchPathStore serverStore;
        PathList searchPathCache;

        IRegistryOp regOp;

        /// <summary>
        /// Order matters: both stores must exist before Read and the merge use them, and Read must
        /// fill the cache before MergeFlexPathsIntoRichPath compares against it. Building the
        /// server store may itself write the server path when that path lacks the hidden dongle
        /// folder.
        /// </summary>
        public SearchPathStore(ITrace tracer, IRegistryOp regOp, Broadcast broadcast, PathSync pathSync)
        {
            this.tracer = tracer;
            this.broadcast = broadcast;
            this.pathSync = pathSync;
            this.regOp = regOp;
            clientStore = new ClientSearchPathStore(tracer, regOp, pathSync);
            serverStore = new ServerSearchPathStore(tracer, regOp);
            searchPathCache = Read();
            MergeFlexPathsIntoRichPath();
        }

        /// <summary>
        /// Reads the registry only when the cache is empty, then stamps the new list with the
        /// current UTC ticks as its BaseVersion and signals listeners through broadcast; later
        /// calls return the same cached list without rereading.
        /// </summary>
        public PathList Read()
        {
            if (null == searchPathCache)
            {
                searchPathCache = ReadRichClientSearchPath();
                searchPathCache.BaseVersion = DateTime.UtcNow.Ticks.ToString();
                broadcast.SearchPathUpdated();
            }
            return searchPathCache;
        }

        /// <summary>
        /// Forces a reload, which gives the cache a new BaseVersion and raises another broadcast.
        /// </summary>
        public void UpdateCache()
        {
            searchPathCache = null;
            Read();
        }

        public void Write(PathList list)
        {
            // A version mismatch means the list was built from an earlier load, so it is rejected
            // before any store is touched. When no cache is loaded the check is skipped.
            if ((null != searchPathCache) && (list.BaseVersion != searchPathCache.BaseVersion))
            {
                throw new SearchPathSyncException("changes were made on an old search path version; path changes cannot be written");
            }

            WriteRichSearchPath(list);
            // store a copy of the search path as written by Flex (for in case we are moved to another architecture)
            clientStore.Write(list);
            // Write Flex server, ensure only local paths appear in server search path
            PathList serverList = new PathList();
            // Only PathElementLocal entries reach the server store; server entries stay in the
            // rich and client paths.
            foreach (PathElement element in list)
            {
                if (element is PathElementLocal)
                {
                    serverList.Add(element);
                }
            }
            serverStore.Write(serverList);

            // ensure our cache is written through
            UpdateCache();
        }

        private void MergeFlexPathsIntoRichPath()
        {
            // Any exception is traced and swallowed, so a failed merge leaves the cache as loaded
            // and does not stop construction.
            try
            {
                // FLEX paths included in merged path so they can be appended to the
                // path list (should they be missing)
                PathList mergedFlexPath = MergePaths(clientStore.Read(), searchPathCache);

                PathList serverList = serverStore.Read();
                foreach (PathElement element in serverList)
                {
                    {
                        // Server paths missing from the merged list are appended; ones already
                        // present are marked selected instead of being added twice.
                        int index = mergedFlexPath.FindIndex(
                            delegate(PathElement e)
                            {
                                return e.EquivalentDestination(element);
                            }
                        );
                        if (index < 0)
                        {
                            mergedFlexPath.Add(element);
                        }
                        else
                        {
                            mergedFlexPath[index].Selected = true;
                        }
                    }
                }

                if (!searchPathCache.IsEquivalent(mergedFlexPath))
                {
                    tracer.Trace("merging FLEXnet path(s) into FTA rich path");
                    // Taking the cache's BaseVersion lets the version check in Write accept this
                    // list.
                    mergedFlexPath.BaseVersion = searchPathCache.BaseVersion;
                    Write(mergedFlexPath);
                }
            }
            catch (Exception ex)
            {
                tracer.Trace("SearchPathStore.MergeFlexPathIntoRichPath exception: {0}", ex.Message);
            }
        }

        /// Blends paths from: "Given Value" (client FLEX Server) and "Resulting Value" (FTA Rich path)
        internal static PathList MergePaths(PathList flexPathOriginal, PathList richPathOriginal)
        {
            // Walks the rich path in its own order. A rich element with no equivalent left in the
            // FLEXnet list goes into the result unselected. Otherwise FLEXnet elements are moved
            // over in their order, each selected, until one matches a remaining rich element; that
            // one takes the rich alias and the rich copy is dropped. Example: FLEXnet [A,B,C] and
            // rich [X,B,Y] give X unselected, then A and B selected with B taking the rich alias,
            // then Y unselected, then C selected by the final loop, so the result is [X,A,B,Y,C].
            PathList result = new PathList();
            // Working on clones keeps the removals below from shrinking the caller's lists.
            PathList flexPath = flexPathOriginal.Clone();
            PathList richPath = richPathOriginal.Clone();

            // merge Rich into Result in rich-path ranked order (avoiding duplicates)
            while (0 < richPath.Count)
            {
                PathElement managerElement = richPath[0];
                
                // skip elements we don't already know about
                //   keeps disks/portals from entering the flexnet search path
                if (!flexPath.Exists(delegate(PathElement element) { return element.EquivalentDestination(managerElement); }))
                {
                    richPath.RemoveAt(0);
                    managerElement.Selected = false;
                    result.Add(managerElement);
                }
                else // don't re-sort the flex paths if we've already got a match
                {
                    // merge Flexnet into Result in Flexnet ranked order
                    while (0 < flexPath.Count)
                    {
                        PathElement adapterElement = flexPath[0];
                        // Adapters enter the result as they exist in Flexnet
                        flexPath.RemoveAt(0);
                        adapterElement.Selected = true;
                        result.Add(adapterElement);

                        // Find the equivalents of the new Adapter element (merge alias)
                        int managerElementIndex = richPath.FindIndex(
                            delegate(PathElement element)
                            {
                                return element.EquivalentDestination(adapterElement);
                            }
                        );
                        // Each match removes one rich element and ends this inner loop, so the
                        // outer loop moves on to the next rich head.
                        if (0 <= managerElementIndex)
                        {
                            // take the alias from the Manager, remove Manager copy from the merge 
                            adapterElement.Alias = richPath[managerElementIndex].Alias;
                            richPath.RemoveAt(managerElementIndex);
                            break;
                        }
                    }
                }
            }

            // now R is empty and F may not be
            while (0 < flexPath.Count)
            {
                PathElement adapterElement = flexPath[0];
                // Adapters enter the result as they exist in Flexnet
                flexPath.RemoveAt(0);
                adapterElement.Selected = true;
                result.Add(adapterElement);

                // Find the equivalents of the new Adapter element (merge alias)
                int managerElementIndex = richPath.FindIndex
                (
                    delegate(PathElement element)
                    {
                        return element.EquivalentDestination(adapterElement);
                    }
                );
                if (0 <= managerElementIndex)
                {
                    // take the alias from the Manager, remove Manager copy from the merge 
                    adapterElement.Alias = richPath[managerElementIndex].Alias;
                    richPath.RemoveAt(managerElementIndex);
                }                
            }

            System.Diagnostics.Debug.Assert((0 == flexPath.Count) && (0 == richPath.Count));

            return result;
        }

        /// <summary>
        /// Only an exception from the read yields defaultValue; a missing value comes back as null,
        /// so the int casts in GetPathElement then throw and that element reads as null.
        /// </summary>
        private object GetPathElementMember(string elementRegPath, string memberName, object defaultValue)
        {
            try
            {
                return regOp.HKLMRead(elementRegPath, memberName);
            }
            catch
            {
                return defaultValue;
            }
        }

        /// <summary>
        /// Strings are written as REG_SZ; any other value goes through ToString as REG_DWORD, so a
        /// Selected of 1 is written as "1". Missing keys are created.
        /// </summary>
        private void SetPathElementMember(string elementRegPath, string memberName, object value)
        {
            if (value is string)
            {
                regOp.HKLMWrite(elementRegPath, memberName, value as string, "REG_SZ", false);
            }
            else
            {
                regOp.HKLMWrite(elementRegPath, memberName, value.ToString(), "REG_DWORD", false);
            }
        }

        private string RegPathFromPathNameAndIndex(string pathName, int index)
        {
            // E.g. pathName "ClientSearchPath" and index 2 give "...\SolviTo
            // Activation\ClientSearchPath\2".
            return string.Format(PathFormatString, pathName, index.ToString());
        }

        /// Path inspection function
        private PathElement GetPathElement(string pathName, int index)
        {
            string elementRegKeyPath = RegPathFromPathNameAndIndex(pathName, index);
            
            try
            {
                int type = (int)GetPathElementMember(elementRegKeyPath, "Type", -1);
                string value = (string)GetPathElementMember(elementRegKeyPath, "Value", null);
                string alias = (string)GetPathElementMember(elementRegKeyPath, "Alias", null);
                bool selected = (0 != (int)GetPathElementMember(elementRegKeyPath, "Selected", 0));
                // Type 0 gives a local element and 1 a server element; a negative type, a missing
                // value or alias, or any other type number makes the result null.
                if (0 > type)
                {
                    return null;
                }

                if ((null == value) || (null == alias))
                {
                    return null;
                }

                PathElement element = null;
                switch (type)
                {
                    case 0:
                        element = new PathElementLocal(value, alias, selected);
                        break;
                    case 1:
                        element = new PathElementServer(value, alias, selected);
                        break;
                }
                return element;
            }
            catch
            {
                return null;
            }
        }

        /// Path update function
        private void SetPathElement(string pathName, int index, PathElement element)
        {
            string elementRegKeyPath = RegPathFromPathNameAndIndex(pathName, index);
 
            // Only the two known element classes map to a type number; any other PathElement
            // throws before anything is written.
            int type = -1;
            if (element is PathElementLocal)
            {
                type = 0;
            }
            else if (element is PathElementServer)
            {
                type = 1;
            }
            else throw new InvalidOperationException();

            SetPathElementMember(elementRegKeyPath, "Type", type);
            SetPathElementMember(elementRegKeyPath, "Value", element.Text);
            SetPathElementMember(elementRegKeyPath, "Alias", element.Alias);
            SetPathElementMember(elementRegKeyPath, "Selected",  element.Selected ? 1 : 0);
        }

        private PathList ReadRichClientSearchPath()
        {
            PathList list = new PathList();
             
            int index = 0;
            PathElement element;
            // Reads indices 0, 1, 2 and onward until the first element that reads as null, so a
            // gap at index 1 hides everything stored at index 2 and above.
            while ((element = GetPathElement(RichSearchPathRegKey, index)) != null)
            {
                list.Add(element);
                index++;
            }

            return list;
        }

        public void WriteRichSearchPath(PathList pathList)
        {
            // Trimming PathFormatString at its last backslash leaves the key for the whole path,
            // so the entire ClientSearchPath tree is deleted first; writing two elements after
            // three were stored then leaves no stale index 2 behind.
            regOp.HKLMRecursiveDelete(string.Format(PathFormatString.Substring(0, PathFormatString.LastIndexOf('\\')), RichSearchPathRegKey));

            int index = 0;
            foreach (PathElement element in pathList)
            {
                SetPathElement(RichSearchPathRegKey, index, element);
                index++;
            }
        }
    }
}
