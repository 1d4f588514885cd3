/*
 * Runs the service side of licence borrowing. Borrow and return calls go to the crutch.
 * Enumeration merges what the licence library reports as borrowed with the .lic files in the
 * user's queue and the shared queue. A timer started by Start copies shared queue files into the
 * queue of every SID that userList.All returns, once at start and then each minute. Every public
 * method and the timer callback take lockObj, so queue file work, crutch calls and library
 * enumeration never overlap, and folder and file names built from SIDs and features pass through
 * CleanName.
 */
using System;
using System.Globalization;
using System.IO;
using System.Threading;

namespace TorvaZa.SolviTo.FTActivationBoost
{
    /// <summary>
    /// Borrows and returns licences through the crutch DLL on behalf of the users, and keeps the
    /// borrow queues: each user's queue (Borrow\&lt;sid&gt;), the user's closed session queue
    /// (Borrow\&lt;sid&gt;\Closed) and the global shared queue (Borrow\Shared), all .lic files named
    /// after their feature, under the common application data folder. While started, the shared
    /// queue is copied into every user's queue.
    /// </summary>
    internal class BorrowSync
    {
        private const int SyncIntervalMilliseconds = 60 * 1000;
        /// <summary>
        /// Under common application data, so every user's queue and the shared queue sit under one
        /// machine-wide folder.
        /// </summary>
        private static readonly string BorrowFolder = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), @"TorvaZa\Borrow");

        private ITrace tracer;
        private ICrutch crutch;
        private IUserList userList;
        private Timer syncTimer;
        private object lockObj = new object();

        public BorrowSync(ITrace tracer, ICrutch crutch, IUserList userList)
        {
            this.tracer = tracer;
            this.crutch = crutch;
            this.userList = userList;
        }

        public void Start()
        {
            lock (lockObj)
            {
                // Calling Start twice keeps the one timer; the due time of 0 runs the first sync
                // at once.
                if (syncTimer == null)
                {
                    syncTimer = new Timer(Sync, null, 0, SyncIntervalMilliseconds);
                    tracer.Trace("BorrowSync started");
                }
            }
        }

        public void Stop()
        {
            lock (lockObj)
            {
                if (syncTimer != null)
                {
                    // Dispose does not wait for a Sync already running; that run finishes under
                    // the lock.
                    syncTimer.Dispose();
                    syncTimer = null;
                    tracer.Trace("BorrowSync stopped");
                }
            }
        }

        public void Borrow(string feature, string version, string serialNumber, string userName,
                           string dateString, int days, int hours, string flexPath)
        {
            lock (lockObj)
            {
                crutch.Borrow(feature, version, serialNumber, userName, dateString, days, hours, flexPath);
            }
        }

        /// <summary>
        /// The parameter order differs from Borrow: flexPath comes second here.
        /// </summary>
        public void Return(string feature, string flexPath, string version, string serialNumber, string userName)
        {
            lock (lockObj)
            {
                crutch.Return(feature, flexPath, version, serialNumber, userName);
            }
        }

        /// <summary>
        /// The borrows FlexNet holds (system), plus the user's queue and the shared queue.
        /// </summary>
        public Set<BorrowInfo> EnumerateBorrowsForUser(string sid)
        {
            Set<BorrowInfo> result = new Set<BorrowInfo>();
            lock (lockObj)
            {
                IntPtr job;
                // A non-zero result skips the library's list but still adds both queues. The job
                // is released in finally, and only after begin has succeeded.
                if (0 == Crutch.FLEXlm.GetBorrowedLicenseBegin(out job))
                {
                    try
                    {
                        char[] featureBuf = new char[256];
                        IntPtr borrowStat;
                        long startTime;
                        long endTime;
                        while (0 == Crutch.FLEXlm.GetBorrowedLicenseNext(job, out borrowStat, featureBuf, featureBuf.Length, out startTime, out endTime))
                        {
                            // The fixed 256-char buffer is turned into a string, and trailing NUL
                            // characters are dropped.
                            string feature = new string(featureBuf).TrimEnd('\0');
                            result.Add(new BorrowInfo(feature, startTime, endTime, BorrowContext.System));
                        }
                    }
                    finally
                    {
                        Crutch.FLEXlm.GetBorrowedLicenseEnd(job);
                    }
                }
                // Added in this order: system borrows, then the user's queue, then the shared
                // queue, each tagged with its context.
                AddQueue(result, UserQueue(sid), BorrowContext.User);
                AddQueue(result, SharedQueue, BorrowContext.Shared);
            }
            return result;
        }

        /// <summary>
        /// Copies the user's queue file of the feature into the shared queue.
        /// </summary>
        public void PropagateSharedBorrow(string sid, string feature)
        {
            lock (lockObj)
            {
                string from = QueueFile(UserQueue(sid), feature);
                if (!File.Exists(from))
                {
                    // Propagating needs an existing borrow in the user's queue; nothing is created
                    // otherwise.
                    throw new FileNotFoundException("no borrow of this feature in the user's queue", from);
                }
                Directory.CreateDirectory(SharedQueue);
                // Overwrites, so a newer user borrow of the same feature replaces the shared copy.
                File.Copy(from, QueueFile(SharedQueue, feature), true);
                tracer.Trace("BorrowSync.PropagateSharedBorrow {0} of user {1}", feature, sid);
            }
        }

        /// <summary>
        /// Removes the .lic files of the feature from the user's closed session queue.
        /// </summary>
        public void ForceReturnCleanup(string sid, string feature)
        {
            lock (lockObj)
            {
                string closed = Path.Combine(UserQueue(sid), "Closed");
                if (!Directory.Exists(closed))
                {
                    return;
                }
                // The pattern also matches files whose names merely start with the feature: for
                // "cad" it deletes both cad.lic and cad2.lic. Files outside Closed are left alone.
                foreach (string file in Directory.GetFiles(closed, CleanName(feature) + "*.lic"))
                {
                    File.Delete(file);
                    tracer.Trace("BorrowSync.ForceReturnCleanup deleted \"{0}\"", file);
                }
            }
        }

        private void Sync(object state)
        {
            lock (lockObj)
            {
                try
                {
                    if (!Directory.Exists(SharedQueue))
                    {
                        return;
                    }
                    // The shared file list is read once per round and reused for every user.
                    string[] shared = Directory.GetFiles(SharedQueue, "*.lic");
                    foreach (string sid in userList.All())
                    {
                        foreach (string file in shared)
                        {
                            string to = Path.Combine(UserQueue(sid), Path.GetFileName(file));
                            // Existing user copies are never overwritten; only missing files are
                            // copied, and a user's folder is created only when a copy is needed.
                            if (!File.Exists(to))
                            {
                                Directory.CreateDirectory(UserQueue(sid));
                                File.Copy(file, to);
                                tracer.Trace("BorrowSync copied shared borrow \"{0}\" to user {1}", file, sid);
                            }
                        }
                    }
                }
                catch (Exception e)
                {
                    // Errors are traced and swallowed so the timer keeps firing, but the rest of
                    // that round is skipped.
                    tracer.Trace("BorrowSync.Sync exception: {0}", e.Message);
                }
            }
        }

        private static void AddQueue(Set<BorrowInfo> result, string folder, BorrowContext context)
        {
            if (!Directory.Exists(folder))
            {
                return;
            }
            foreach (string file in Directory.GetFiles(folder, "*.lic"))
            {
                DateTime written = File.GetLastWriteTimeUtc(file);
                // The feature name is the file name without .lic; the start is the file's last
                // write time, and the end comes from BorrowEnd.
                result.Add(new BorrowInfo(Path.GetFileNameWithoutExtension(file), SecondsSince1970(written),
                                          SecondsSince1970(BorrowEnd(file, written)), context));
            }
        }

        /// <summary>
        /// Borrow times go out as FlexNet gives them: seconds since 1970-01-01 UTC.
        /// </summary>
        private static long SecondsSince1970(DateTime utc)
        {
            // The epoch has Kind Unspecified and subtraction ignores Kind, so the input must
            // already be UTC; one day after the epoch gives 86400.
            return (long)(utc - new DateTime(1970, 1, 1)).TotalSeconds;
        }

        /// <summary>
        /// A queued borrow ends when its licence does: the expiry date of the file's first FEATURE or
        /// INCREMENT line ("INCREMENT feature vendor version 31-dec-2030 ..."), else when it was queued.
        /// </summary>
        private static DateTime BorrowEnd(string file, DateTime written)
        {
            // Reads the whole file; an I/O error propagates through AddQueue to the caller of
            // EnumerateBorrowsForUser.
            foreach (string line in File.ReadAllLines(file))
            {
                string[] fields = line.Split(new char[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
                // Only the first FEATURE or INCREMENT line with at least five fields counts, and
                // its fifth field is taken as the expiry.
                if (fields.Length > 4 && (fields[0].ToUpperInvariant() == "FEATURE" || fields[0].ToUpperInvariant() == "INCREMENT"))
                {
                    DateTime end;
                    // A fifth field not in d-MMM-yyyy form gives the write time instead; a parsed
                    // date comes out as midnight UTC.
                    return DateTime.TryParseExact(fields[4], "d-MMM-yyyy", CultureInfo.InvariantCulture, DateTimeStyles.AssumeUniversal | DateTimeStyles.AdjustToUniversal, out end) ? end : written;
                }
            }
            return written;
        }

        private static string SharedQueue
        {
            get { return Path.Combine(BorrowFolder, "Shared"); }
        }

        private static string UserQueue(string sid)
        {
            return Path.Combine(BorrowFolder, CleanName(sid));
        }

        private static string QueueFile(string folder, string feature)
        {
            return Path.Combine(folder, CleanName(feature) + ".lic");
        }

        /// <summary>
        /// Keeps a SID or feature name from leaving the queue folder.
        /// </summary>
        private static string CleanName(string name)
        {
            // On Windows, each character invalid in file names, path separators included, becomes
            // '_', and then ".." becomes '_'. For example, "..\x" becomes ".._x" and then "__x". A
            // null name throws NullReferenceException.
            foreach (char c in Path.GetInvalidFileNameChars())
            {
                name = name.Replace(c, '_');
            }
            return name.Replace("..", "_");
        }
    }
}
