using System;
using System.Collections.Generic;
using TorvaZa.SolviTo.FTActivationBoost;
using TorvaZa.SolviTo.EventViewer;
using System.IO;

/// <summary>
/// Helper class that encapsulates a FileSystemWatcher.
/// This class is constructed per event handler. Typically there are multiple event handlers, e.g. Changed, Created, etc.
/// </summary>
namespace TorvaZa.SolviTo.FTActivationBoost
{
    /// <summary>
    /// Owns one FileSystemWatcher per directory that could be opened; disposing stops every
    /// watcher, and all of them report to the same handler.
    /// </summary>
    class FileWatcher : IDisposable { 
        #region Members

        private WatcherList watchList;
        private object lockObj = new object();
        private ITrace tracer;
        private FileSystemEventHandler handler;
        private bool isDisposed = false;

        #endregion Members


        /// <summary>
        /// Watch changes for the specified directory.
        /// </summary>
        /// <param name="path">The directory to monitor, in standard or Universal Naming Convention (UNC) notation.</param>
        /// <param name="filter">The type of files to watch. For example, "*.txt" watches for changes to all text files.</param>
        public FileWatcher(string path, string filter, FileSystemEventHandler handler, ITrace tracer) : this(new string[] { path }, filter, handler, tracer) { }


        /// <summary>
        /// Watch changes for some directories in a specified set.
        /// </summary>
        /// <param name="pathSet">The directories to monitor, in standard or Universal Naming Convention (UNC) notation.</param>
        /// <param name="filter">The type of files to watch. For example, "*.txt" watches for changes to all text files.</param>
        public FileWatcher(IEnumerable<string> pathSet, string filter, FileSystemEventHandler handler, ITrace tracer)
        {
            this.handler = handler;
            this.tracer = tracer;

            // A path that throws ArgumentException, such as a missing directory, is skipped and
            // the rest are still watched; any other exception stops the loop, so later paths get
            // no watcher.
            lock (lockObj)
            {
                this.watchList = new WatcherList(); // our list of watchers

                // Create watchers for all relevant paths
                FileSystemWatcher watcher;
                foreach (string path in pathSet)
			    {
				    try
				    {
					    watcher = new FileSystemWatcher(path, filter);
					    tracer.Trace("FileWatcher created FileSystemWatcher: " + path);	
					    // Raising is enabled before the filter and handlers are set, so a change
					    // made in this short window may be reported under the default filter or
					    // with no handler attached yet.
					    watcher.EnableRaisingEvents = true;
					    watcher.IncludeSubdirectories = false;
					    watcher.NotifyFilter = NotifyFilters.FileName
						    | NotifyFilters.DirectoryName
						    | NotifyFilters.LastWrite
						    | NotifyFilters.CreationTime;

					    // Register the event handler appropriately
					    watcher.Renamed += new RenamedEventHandler(handler); 
					    // One handler serves all four kinds of change, so it must not rely on the
					    // event kind; a single file save can raise several Changed events.
					    watcher.Deleted += new FileSystemEventHandler(handler); 
					    watcher.Created += new FileSystemEventHandler(handler);
					    watcher.Changed += new FileSystemEventHandler(handler);

					    watchList.Add(watcher);
				    }
				    catch (ArgumentException e)
				    {
					    tracer.Trace("FileWatcher caught ArgumentException while creating FileSystemWatcher and continuing: " + e.Message);
				    }
				    catch (Exception e)
				    {
					    // unexpected error, don't try anymore:
					    tracer.Trace("FileWatcher caught other exception while creating FileSystemWatcher: " + e.Message);
					    break;
				    }
			    }
            }
	    }

        private void StopFileWatchers()
        {
            lock (lockObj)
            {
                foreach (FileSystemWatcher watcher in watchList)
                {
                    watcher.Dispose();
                }
                watchList.Clear();
            }
        }

        public void Dispose()
        {
            // Guarded by the flag, so a second Dispose does nothing and does not meet the nulled
            // list.
            if (!isDisposed)
            {
                isDisposed = true;
                StopFileWatchers();
                watchList = null;
            }
        }
    }
}
