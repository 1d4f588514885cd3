using System;
using System.Collections.Generic;
using System.IO;
using System.Runtime.InteropServices;
using TorvaZa.SolviTo.FTACommon;

namespace TorvaZa.SolviTo.FTActivationBoost
{
    /// <summary>
    /// <para>Handles the complexity of watching the root of a removable drive for
    /// the appearance of an Activations folder, watching files in that Activations
    /// folder for changes, and synchronizing the drive's activations to the user's
    /// local hidden dongle folder.</para>
    /// <para>Note this is insufficient to handle the case of SecureDrives, which are
    /// scanned for changes periodically rather than in response to queries.  Solving
    /// this problem would require some external trigger to inform us that the user
    /// was making an activation query and that we should thus force a synchronization.
    /// </para>
    /// </summary>
    internal class RemovableDriveFileWatcher : IDisposable
    {
        #region Instance data members

        /// <summary>
        /// Access to DeviceNotifyHandle
        /// </summary>
        public IntPtr DeviceNotifyHandle { get { return deviceNotifyHandle; } }

        /// <summary>
        /// Access to DriveName
        /// </summary>
        public string DriveName { get { return driveName; } }
        #endregion

        #region All other instance data members
        /// <summary>
        /// The drive letter for the removable drive we're watching, in upper case, no ":"
        /// </summary>
        private string driveName;

        /// <summary>
        /// A value that we store to keep track of the Device Notify handle so we can deallocate this before unmapping this drive.
        /// </summary>
        private IntPtr deviceNotifyHandle;

        /// <summary>
        /// The path of the Activations folder we watch/copy from on the removable drive
        /// </summary>
        private string sourceFolder;

        /// <summary>
        /// The pattern used to match file names for copying/deleting from the hiddenDongleFolder
        /// </summary>
        private string localSearchPattern;

        /// <summary>
        /// The FileWatcher instance we use to watch for appearance/deletion of Activations folder
        /// </summary>
        private FileWatcher rootWatcher;

        /// <summary>
        /// The FileWatcher instance we use to activate when the contents of Activations folder change
        /// </summary>
        private FileWatcher activationsWatcher;

        /// <summary>
        /// Delay any sync operations until after activity stops for this period
        /// </summary>
        private InactivityTimer inactivityTimer;

        /// <summary>
        /// Save the tracer for use in our instance methods
        /// </summary>
        private ITrace tracer;
        #endregion

        #region Constructors and destructors

        /// <summary>
        /// Construct from a drive name and a trace instance
        /// </summary>
        /// <param name="driveName">The drive letter of the watched removable drive</param>
        /// <param name="tracer">Any diagnostic messages are mirrored to this trace instance</param>
        public RemovableDriveFileWatcher(string driveName, ITrace tracer)
        {
            if (driveName == null)
            {
                throw new ArgumentNullException("RemovableDriveFileWatcher constructed with null driveName");
            }

            if (driveName.Length != 1)
            {
                throw new ArgumentException("RemovableDriveFileWatcher requires driveName.Length to be 1");    
            }

            // Upper-casing comes before the range check so "e" is accepted as "E"; the upper-case
            // letter then feeds both the destination names and localSearchPattern.
            driveName = driveName.ToUpper();
            if ((driveName[0] < 'A') || (driveName[0] > 'Z'))
            {
                throw new ArgumentException("RemovableDriveFileWatcher requires driveName to be letter A through Z");
            }
            
            this.driveName = driveName;
            this.tracer = tracer;

            // Each Reset restarts a 2000 ms wait, so DoFileSync runs only once the Activations
            // folder has been quiet for two seconds.
            inactivityTimer = new InactivityTimer(2000,  DoFileSync, tracer);

            // Calculate the folder we've got to do all the work against.
            sourceFolder = string.Format("{0}:\\{1}", driveName, "Activations");
            // Must stay in step with FormatDestFileForDrive. On drive E, "site.lic" is copied as
            // "$E.site.lic", which "$E.*.lic" matches. The drive prefix keeps each drive's files
            // apart in the shared hidden folder, so deleting here never touches another drive's
            // copies.
            localSearchPattern = String.Format("${0}.*.lic", driveName);

            // If it's already in place, get the Activations folder into the correct state for Hasp to be done inquiries.
            // If it's not there, we'll wait until we get a notification (startup).
            CheckForRootChanges();

            // Set the root FileWatcher to see when the activations folder gets removed and recreated (resyncing the
            // files when this happens).  If it doesn't exist, the FileWatcher is inactive until the
            // Activations folder gets created.
            string rootPath = string.Format("{0}:\\", driveName);
            rootWatcher = new FileWatcher(rootPath, "Activations",
                                          RootChangeHandler, tracer);

            // Set up the listener that responds to changes from the service.  This is what gets the whole
            // process started going, by having the Activations folder created, and having us call CheckForRootChanges
            // (which will initialize the second-level watcher).
            RegisterForDeviceMessages(rootPath);

            tracer.Trace("RemovableDriveFileWatcher constructed for drive {0}", driveName);
        }

        /// <summary>
        /// Use the Win32 API to create a listener for messages about target drive.  Get the
        /// DeviceNotifyHandle to keep.
        /// </summary>
        /// <param name="rootPath">The path with drive letter and volume seperator to register for</param>
        /// <returns>True if this seems to work, false otherwise</returns>
        private bool RegisterForDeviceMessages(string rootPath)
        {
            Win32Service.DEV_BROADCAST_HANDLE devBroadcastHandle = new Win32Service.DEV_BROADCAST_HANDLE();

            // Size of the structure
            int size = Marshal.SizeOf(devBroadcastHandle);
            // The native API takes the structure's size from dbch_size, so it must be set before
            // marshalling.
            devBroadcastHandle.dbch_size = size;
            devBroadcastHandle.dbch_devicetype = Win32Service.DBT_DEVTYP_HANDLE;
	        
            // Get a file handle (that we'll never need; ignore exceptions).
            IntPtr handle = CreateFileHandle(rootPath);
            devBroadcastHandle.dbch_handle = handle;

            // Marshal into native format.
            IntPtr devBroadcastHandlePointer = IntPtr.Zero;
            try
            {
                devBroadcastHandlePointer = Marshal.AllocHGlobal(size);
                Marshal.StructureToPtr(devBroadcastHandle, devBroadcastHandlePointer, true);
                // With DEVICE_NOTIFY_SERVICE_HANDLE, notifications go to the service's control
                // handler rather than to a window.
                deviceNotifyHandle = Win32Service.RegisterDeviceNotification(Win32Service.ServiceHandle,
                                                                      devBroadcastHandlePointer,
                                                                      Win32Service.DEVICE_NOTIFY_SERVICE_HANDLE);
            }
            finally
            {
                // Free the unmanaged memory that you allocated earlier or there will be a memory leak.
                if (devBroadcastHandlePointer != IntPtr.Zero)
                {
                    Marshal.FreeHGlobal(devBroadcastHandlePointer);
                }

                // The volume handle is only needed for the registration call, so it is closed in
                // the finally block whether registration worked or not. It is zero when CreateFile
                // failed, and then there is nothing to close.
                if (handle != IntPtr.Zero)
                {
                    Win32Service.CloseHandle(handle);
                }
            }

            // False when RegisterDeviceNotification returned zero. In that case no notifications
            // arrive, and Dispose has nothing to unregister.
            return (deviceNotifyHandle != IntPtr.Zero);
        }

        /// <summary>
        /// Use the Win32 API to acquire a read handle on an existing volume.
        /// </summary>
        /// <param name="rootPath">The path to the volume to access</param>
        /// <returns>Valid handle or IntPtr.Zero if fails</returns>
        private static IntPtr CreateFileHandle(string rootPath)
        {
            // FileFlagBackupSemantics is required for CreateFile to open a directory such as a
            // drive root. Sharing read and write avoids locking other users out of the volume.
            IntPtr handle = Win32Service.CreateFile(rootPath,
                                            (uint)Win32Service.EFileAccess.GenericRead,
                                            (uint)(Win32Service.EFileShare.Read | Win32Service.EFileShare.Write),
                                            0,
                                            (uint)Win32Service.ECreationDisposition.OpenExisting,
                                            (uint)(Win32Service.EFileAttributes.Normal | Win32Service.EFileAttributes.FileFlagBackupSemantics),
                                            0);

            // CreateFile reports failure as INVALID_HANDLE_VALUE rather than zero. Mapping it to
            // zero gives callers a single value to test.
            if (Win32Service.INVALID_HANDLE_VALUE == handle)
            {
                return IntPtr.Zero;
            }

            return handle;
        }
        #endregion

        #region IDisposable members

        /// <summary>
        /// Implement the IDisposable contract by calling the version that takes a boolean and
        /// suppressing finalization
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        /// <summary>
        /// We need to clean up the unmanaged device notification handle, even if
        /// dispose isn't invoked (i.e. using finalize to dispose resources)
        /// </summary>
        /// <param name="disposing">True when called from Dispose(), false from the finalizer</param>
        protected virtual void Dispose(bool disposing)
        {
            // Managed objects are touched only when disposing. The finalizer path releases only
            // the unmanaged notification handle.
            if (disposing)
            {
                // The timer and watchers are stopped before the local copies are deleted, so no
                // further sync is triggered to copy files back afterwards.
                inactivityTimer.Stop();

                if (rootWatcher != null)
                {
                    rootWatcher.Dispose();
                }
                rootWatcher = null;

                if (activationsWatcher != null)
                {
                    activationsWatcher.Dispose();
                }
                activationsWatcher = null;

                DeleteFromLocalDrive();
            }

            // This runs on both the Dispose and finalizer paths. A non-zero handle means
            // registration succeeded and must be undone.
            if (deviceNotifyHandle != IntPtr.Zero)
            {
                Win32Service.UnregisterDeviceNotification(deviceNotifyHandle);
            }
        }

        /// <summary>
        /// Clean out the DeviceNotifyHandle even if Dispose() is never invoked (invokes Dispose(false))
        /// </summary>
        ~RemovableDriveFileWatcher()
        {
            Dispose(false);
        }

        #endregion

        #region File watcher event handlers

        /// <summary>
        /// Check to see whether the Activations folder exists on the watched drive
        /// or not, initializing or disposing of the second level watcher as needed.
        /// </summary>
        private void CheckForRootChanges()
        {
            // The folder's presence and whether activationsWatcher is set give four cases: exists
            // and watched (nothing to do), exists and unwatched (sync and start watching), gone
            // and watched (stop and clean up), gone and unwatched (nothing to do).
            if (Directory.Exists(sourceFolder))
            {
                // Already exists and we have an active FileWatcher
                if (activationsWatcher != null)
                {
                    // Returning here keeps repeated root events from creating a second watcher or
                    // resyncing needlessly.
                    return;
                }

                // Exists but we've got no FileWatcher yet; clean house
                DeleteFromLocalDrive();

                // Synchronize the files we've got
                CopyToLocalDrive();

                activationsWatcher = new FileWatcher(sourceFolder, "*.lic",
                                                     ActivationsChangeHandler, tracer);

                tracer.Trace("RemovableDriveFileWatcher.CheckForRootChanges started watching drive {0}", driveName);
            }
            else
            {
                // Doesn't exist and we've got a FileWatcher invoked; dispose of it and clean house
                if (activationsWatcher != null)
                {
                    activationsWatcher.Dispose();
                    activationsWatcher = null;
     
                    // When the folder disappears, its activations must no longer be visible
                    // locally.
                    DeleteFromLocalDrive();

                    tracer.Trace("RemovableDriveFileWatcher.CheckForRootChanges stopped watching drive {0}", driveName);   
                }
            }
        }

        /// <summary>
        /// Handler invoked when the watched folder on drive changes.
        /// </summary>
        /// <param name="sender">(ignored)</param>
        /// <param name="e">(ignored)</param>
        private void RootChangeHandler(object sender, FileSystemEventArgs e)
        {
            // Every root event just re-evaluates state. CheckForRootChanges is safe to repeat
            // because it acts only on a state change.
            CheckForRootChanges();
        }

        /// <summary>
        /// Handler invoked when a watched file changes.
        /// </summary>
        /// <param name="sender">(ignored)</param>
        /// <param name="e">(ignored)</param>
        private void ActivationsChangeHandler(object sender, FileSystemEventArgs e)
        {
            // A burst of file events only pushes the sync back, so many changes produce a single
            // sync.
            inactivityTimer.Reset();
        }

        private void DoFileSync(object o, EventArgs args)
        {
            tracer.Trace("RemovableDriveFileWatcher.DoFileSync synchronizing drive {0}", driveName);

            // A full delete-then-copy reflects deletions as well as additions. Between the two
            // calls, none of this drive's files are present locally.
            DeleteFromLocalDrive();
            CopyToLocalDrive();
        }
        #endregion

        #region Private helper methods

        /// <summary>
        /// Format the activation file name to the local drive we use
        /// </summary>
        /// <param name="fileName">Name of file being copied (not full path)</param>
        /// <returns>File name that we copy into the hiddenDongleFolder area</returns>
        private string FormatDestFileForDrive(string fileName)
        {
            // Drive "E" and "site.lic" give "$E.site.lic".
            return String.Format("${0}.{1}", driveName, fileName);
        }

        /// <summary>
        /// Copy all of the files in the method-local source folder to
        /// the user's local hidden dongle folder.
        /// </summary>
        private void CopyToLocalDrive()
        {
            if (!Directory.Exists(sourceFolder))
            {
                return;
            }

            // If the folder cannot be created, the failure is only traced. Each copy below then
            // fails on its own and is traced too.
            if (!Directory.Exists(PathElementLocal.HiddenDongleFolder))
            {
                try
                {
                    Directory.CreateDirectory(PathElementLocal.HiddenDongleFolder);
                }
                catch(Exception x)
                {
                    tracer.Trace("RemovableDriveFileWatcher.CopyToLocalDrive couldn't create \"{0}\": {1}",
                                 PathElementLocal.HiddenDongleFolder, x.Message);          
                }
            }
 
            string[] localFiles = Directory.GetFiles(sourceFolder, "*.lic", SearchOption.TopDirectoryOnly);
            // Each file has its own try, so one unreadable or locked file does not stop the rest
            // from copying.
            foreach (string fromFilePath in localFiles)
            {
                try
                {
                    var destFile = FormatDestFileForDrive(Path.GetFileName(fromFilePath));
                    var destFolderPath = Path.Combine(PathElementLocal.HiddenDongleFolder, destFile);
                    // Overwrite is on so a changed file on the drive replaces the earlier local
                    // copy.
                    File.Copy(fromFilePath, destFolderPath, true);
                    tracer.Trace("RemovableDriveFileWatcher.CopyToLocalDrive copied \"{0}\"", fromFilePath);
                }
                catch (Exception x)
                {
                    tracer.Trace("RemovableDriveFileWatcher.CopyToLocalDrive failed for \"{0}\"; {1}",
                                 fromFilePath, x.Message);
                }
            }            
        }

        /// <summary>
        /// Delete all files matching our pattern from the user's hidden dongle folder
        /// </summary>
        private void DeleteFromLocalDrive()
        {
            if (!Directory.Exists(PathElementLocal.HiddenDongleFolder))
            {
                return;
            }

            // List of all files to delete matching the search pattern
            string[] localFiles = Directory.GetFiles(PathElementLocal.HiddenDongleFolder,
                                                     localSearchPattern, SearchOption.TopDirectoryOnly);
   
            // Each file has its own try, so a file that cannot be deleted is traced and the
            // remaining ones are still removed.
            foreach (string toFilePath in localFiles)
            {
                try
                {
                    File.Delete(toFilePath);
                    tracer.Trace("RemovableDriveFileWatcher.DeleteFromLocalDrive deleted \"{0}\"", toFilePath);
                }
                catch (Exception x)
                {
                    tracer.Trace("RemovableDriveFileWatcher.DeleteFromLocalDrive failed for \"{0}\"; {1}",
                                 toFilePath, x.Message);
                }
            }            
        }

        #endregion
    }
}
