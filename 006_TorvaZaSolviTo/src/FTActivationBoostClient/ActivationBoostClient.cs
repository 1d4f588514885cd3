/*
 * Talks to a local helper service over TCP on the loopback address. Each public command builds a
 * Packet tagged with a "command" key. Send opens a fresh connection, writes the packet, reads one
 * length-prefixed reply and turns an "error" key into an exception. The port is read from the
 * registry on each Send, with a fixed fallback. Broadcast observers sit in a static list shared by
 * all instances, and a static timer polls registry counters once a second, calling an observer's
 * handler when its counter changes to a new non-null value.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Security.Principal;
using System.Threading;
using Microsoft.Win32;
using TorvaZa.SolviTo.FTACommon;
using TorvaZa.SolviTo.FTActivationBoost;

namespace TorvaZa.SolviTo.FTActivationBoostClient
{
    /// <summary>
    /// Client of the activation helper service: each call sends one Packet with a "command" key
    /// to the helper's loopback TCP port and reads one Packet back. A reply with an "error" key
    /// throws BoostServiceException (BoostServiceFlexException for "error_flex"); no reply throws
    /// one with ErrorCode "error_connection". Broadcasts are counters the helper keeps in the
    /// registry; observers are called when a counter changes.
    /// </summary>
    public class ActivationBoostClient
    {
        /// <summary>
        /// Read under HKEY_LOCAL_MACHINE both for the port value and, through BroadcastKey, for the
        /// broadcast counters.
        /// </summary>
        private const string HelperKey = @"Software\Fenlevio Software\Solvito Activation";
        /// <summary>
        /// Each value name under this key is a broadcast message, and its data is the counter that
        /// PollBroadcasts compares.
        /// </summary>
        private const string BroadcastKey = HelperKey + @"\Broadcast";
        private const int DefaultTcpPort = 54967;
        /// <summary>
        /// Applies to socket sends and receives only; TcpClient.Connect is not bounded by these
        /// settings.
        /// </summary>
        private const int TimeoutMilliseconds = 10000;
        private const int BroadcastPollMilliseconds = 1000;

        /// <summary>
        /// One registration: the handler, the value name it watches, and the last counter text
        /// seen, which is null when the value was absent.
        /// </summary>
        private class BroadcastObserver
        {
            public EventHandler<EventArgs> Handler;
            public string Message;
            public string LastCount;
        }

        /// <summary>
        /// Static, so every client instance shares one list; it is also the lock for the list and
        /// for broadcastTimer.
        /// </summary>
        private static readonly List<BroadcastObserver> observers = new List<BroadcastObserver>();
        /// <summary>
        /// Created by the first BroadcastAddObserver and disposed only by BroadcastShutdown, so
        /// removing all observers leaves it polling an empty list.
        /// </summary>
        private static Timer broadcastTimer;

        /// <summary>
        /// The port the helper service recorded in the registry, or the first of its ports.
        /// </summary>
        public static int TcpPort
        {
            get
            {
                // Any failure falls through to the default port: a missing key, denied access, or
                // data Convert.ToInt32 cannot read such as "abc". The registry is read on every
                // access, so each Send picks up a changed port.
                try
                {
                    using (RegistryKey key = Registry.LocalMachine.OpenSubKey(HelperKey))
                    {
                        object value = key == null ? null : key.GetValue("Helper TCP Port");
                        if (value != null)
                        {
                            return Convert.ToInt32(value);
                        }
                    }
                }
                catch (Exception)
                {
                }
                return DefaultTcpPort;
            }
        }

        #region Commands
        public string GetBoostServiceVersion()
        {
            // A reply without "version" gives null rather than throwing.
            return Send(NewRequest("getinfo"))["version"];
        }

        public void WriteFile(string path, string name, byte[] data)
        {
            Packet request = NewRequest("writefile");
            request["path"] = path;
            request["name"] = name;
            // The file contents travel as the packet's data attachment, not as a key.
            request.DataAttachment = data;
            Send(request);
        }

        public void DeleteFile(string path, string name)
        {
            Packet request = NewRequest("deletefile");
            request["path"] = path;
            request["name"] = name;
            Send(request);
        }

        /// <summary>
        /// Returns the name the copy got in the destination folder.
        /// </summary>
        public string CopyActivationFile(string name, string fromPath, string toPath)
        {
            Packet request = NewRequest("copyfile");
            request["name"] = name;
            request["frompath"] = fromPath;
            request["topath"] = toPath;
            // The helper may give the copy another name, so callers should use the returned name,
            // not the one passed in.
            return Send(request)["name"];
        }

        public List<string> EnumerateActivationFiles(string path)
        {
            Packet request = NewRequest("enumactivationfiles");
            request["path"] = path;
            Packet response = Send(request);
            List<string> files = new List<string>();
            // Keys run file_0, file_1, ... and reading stops at the first missing index: a reply
            // with file_0, file_1 and file_3 yields two names.
            for (int i = 0; response[string.Format("file_{0}", i)] != null; i++)
            {
                files.Add(response[string.Format("file_{0}", i)]);
            }
            return files;
        }

        public string ReadRegKey(string key, string name)
        {
            Packet request = NewRequest("readregkey");
            request["key"] = key;
            request["name"] = name;
            return Send(request)["value"];
        }

        public void WriteRegKey(string key, string name, string kind, string value)
        {
            Packet request = NewRequest("writeregkey");
            request["key"] = key;
            request["name"] = name;
            request["kind"] = kind;
            request["value"] = value;
            Send(request);
        }

        public void DeleteRegKey(string key)
        {
            Packet request = NewRequest("deleteregkey");
            request["key"] = key;
            Send(request);
        }

        public void StartFlexService()
        {
            Send(NewRequest("startflexservice"));
        }

        public PathList ReadSearchPath()
        {
            Packet response = Send(NewRequest("readsearchpath"));
            PathList paths = new PathList();
            paths.BaseVersion = response["baseversion"];
            // Entries are counted by type_i. A missing text becomes empty, alias may stay null,
            // only "yes" marks a path selected, and any type other than "local" becomes a server
            // path.
            for (int i = 0; response[string.Format("type_{0}", i)] != null; i++)
            {
                string text = response[string.Format("text_{0}", i)] ?? string.Empty;
                string alias = response[string.Format("alias_{0}", i)];
                bool selected = response[string.Format("selected_{0}", i)] == "yes";
                if (response[string.Format("type_{0}", i)] == "local")
                {
                    paths.Add(new PathElementLocal(text, alias, selected));
                }
                else
                {
                    paths.Add(new PathElementServer(text, alias, selected));
                }
            }
            return paths;
        }

        public void WriteSearchPath(PathList paths)
        {
            Packet request = NewRequest("writesearchpath");
            request["baseversion"] = paths.BaseVersion;
            int i = 0;
            foreach (PathElement path in paths)
            {
                // Uses the same indexed keys ReadSearchPath reads, in list order, so the order of
                // paths survives a round trip.
                request[string.Format("type_{0}", i)] = (path is PathElementLocal) ? "local" : "server";
                request[string.Format("text_{0}", i)] = path.Text;
                // An empty alias is left out, so reading it back gives a null alias, not an empty
                // one.
                if (!string.IsNullOrEmpty(path.Alias))
                {
                    request[string.Format("alias_{0}", i)] = path.Alias;
                }
                request[string.Format("selected_{0}", i)] = path.Selected ? "yes" : "no";
                i++;
            }
            Send(request);
        }

        public void Borrow(string feature, string version, string serialNumber, string dateString, int days, int hours, string flexPath)
        {
            Packet request = NewRequest("flexborrow");
            request["feature"] = feature;
            // A null version or serial number goes as an empty string. The user name is the
            // process's account name, while the cleanup and enumeration commands below send the
            // SID.
            request["version"] = version ?? string.Empty;
            request["serialnumber"] = serialNumber ?? string.Empty;
            request["username"] = UserName;
            request["datestring"] = dateString;
            request["days"] = days.ToString();
            request["hours"] = hours.ToString();
            request["flexpath"] = flexPath;
            Send(request);
        }

        public void Return(string feature, string serialNumber, string version, string flexPath)
        {
            Packet request = NewRequest("flexreturn");
            request["feature"] = feature;
            request["serialnumber"] = serialNumber ?? string.Empty;
            request["version"] = version ?? string.Empty;
            request["username"] = UserName;
            request["flexpath"] = flexPath;
            Send(request);
        }

        public void ReturnCleanup(string feature)
        {
            Packet request = NewRequest("returncleanup");
            request["sid"] = UserSid;
            request["feature"] = feature;
            Send(request);
        }

        public void PropagateSharedBorrow(string feature)
        {
            Packet request = NewRequest("propagatesharedborrow");
            request["sid"] = UserSid;
            request["feature"] = feature;
            Send(request);
        }

        public List<FlexBorrowInfo> EnumerateBorrows()
        {
            Packet request = NewRequest("enumflexborrows");
            request["sid"] = UserSid;
            Packet response = Send(request);
            List<FlexBorrowInfo> borrows = new List<FlexBorrowInfo>();
            // Entries run while feature_i exists. A missing or unparsable start or end time leaves
            // 0, since long.TryParse sets its out value to 0 on failure.
            for (int i = 0; response[string.Format("feature_{0}", i)] != null; i++)
            {
                FlexBorrowInfo info = new FlexBorrowInfo();
                info.FeatureName = response[string.Format("feature_{0}", i)];
                long.TryParse(response[string.Format("starttime_{0}", i)], out info.StartTime);
                long.TryParse(response[string.Format("endtime_{0}", i)], out info.EndTime);
                // Mapped by string, not by enum order; any other text, or none, gives
                // BORROWED_FEATURE_UNKNOWN.
                switch (response[string.Format("context_{0}", i)])
                {
                    case "shared": info.Context = FlexBorrowContext.BORROWED_FEATURE_SHARED; break;
                    case "user": info.Context = FlexBorrowContext.BORROWED_FEATURE_USER; break;
                    case "system": info.Context = FlexBorrowContext.BORROWED_FEATURE_SYSTEM; break;
                    default: info.Context = FlexBorrowContext.BORROWED_FEATURE_UNKNOWN; break;
                }
                borrows.Add(info);
            }
            return borrows;
        }
        #endregion

        #region Broadcasts
        public void BroadcastAddObserver(EventHandler<EventArgs> handler, string message)
        {
            lock (observers)
            {
                BroadcastObserver observer = new BroadcastObserver();
                observer.Handler = handler;
                observer.Message = message;
                // Seeded with the current counter, so an existing value does not fire on the first
                // poll; only later changes do.
                observer.LastCount = ReadBroadcastCount(message);
                observers.Add(observer);
                // After BroadcastShutdown the timer is null again, so a new observer restarts
                // polling.
                if (broadcastTimer == null)
                {
                    broadcastTimer = new Timer(PollBroadcasts, null, BroadcastPollMilliseconds, BroadcastPollMilliseconds);
                }
            }
        }

        /// <summary>
        /// Removes every observer whose handler belongs to the given object.
        /// </summary>
        public void BroadcastRemoveObserver(object target)
        {
            lock (observers)
            {
                // Matches on the delegate's Target. Handlers of static methods (Target null) are
                // removed only when target is null, and every handler of the same object goes at
                // once.
                observers.RemoveAll(delegate(BroadcastObserver o) { return o.Handler.Target == target; });
            }
        }

        public static void BroadcastShutdown()
        {
            lock (observers)
            {
                // Static: it clears the observers of every client instance, not just this one.
                observers.Clear();
                if (broadcastTimer != null)
                {
                    broadcastTimer.Dispose();
                    broadcastTimer = null;
                }
            }
        }

        private static void PollBroadcasts(object state)
        {
            List<BroadcastObserver> changed = new List<BroadcastObserver>();
            lock (observers)
            {
                foreach (BroadcastObserver observer in observers)
                {
                    string count = ReadBroadcastCount(observer.Message);
                    // Counters are compared as text. "3" to "4" fires, "4" to null only updates
                    // LastCount, and null back to "1" fires again.
                    if (count != observer.LastCount)
                    {
                        observer.LastCount = count;
                        // Counters removed by a helper that stops tell of no event.
                        if (count != null)
                            changed.Add(observer);
                    }
                }
            }
            // Handlers run after the lock is released, so a handler may add or remove observers
            // without altering the list being enumerated, and a slow handler does not block
            // registration. They run on a timer thread, and an exception from one skips the
            // handlers after it in that round.
            foreach (BroadcastObserver observer in changed)
            {
                observer.Handler(null, EventArgs.Empty);
            }
        }

        private static string ReadBroadcastCount(string message)
        {
            try
            {
                using (RegistryKey key = Registry.LocalMachine.OpenSubKey(BroadcastKey))
                {
                    // The key is reopened on every read, and data is turned into text with
                    // ToString, so a DWORD 5 reads as "5". A missing key or value, or any
                    // exception, reads as null.
                    object value = key == null ? null : key.GetValue(message);
                    return value == null ? null : value.ToString();
                }
            }
            catch (Exception)
            {
                return null;
            }
        }
        #endregion

        private static string UserName
        {
            get { return Environment.UserName; }
        }

        private static string UserSid
        {
            get
            {
                try
                {
                    // If the Windows identity or its SID cannot be read, the account name is sent
                    // in its place.
                    return WindowsIdentity.GetCurrent().User.Value;
                }
                catch (Exception)
                {
                    return Environment.UserName;
                }
            }
        }

        /// <summary>
        /// Every request carries its command name under "command"; callers add further keys.
        /// </summary>
        private static Packet NewRequest(string command)
        {
            Packet request = new Packet();
            request["command"] = command;
            return request;
        }

        /// <summary>
        /// One request and its reply over a new loopback connection.
        /// </summary>
        private static Packet Send(Packet request)
        {
            Packet response;
            try
            {
                // A new connection is opened for each request and closed by the using blocks after
                // one reply.
                using (TcpClient client = new TcpClient())
                {
                    client.SendTimeout = TimeoutMilliseconds;
                    client.ReceiveTimeout = TimeoutMilliseconds;
                    client.Connect(IPAddress.Loopback, TcpPort);
                    using (NetworkStream stream = client.GetStream())
                    {
                        byte[] bytes = request.GetBytes();
                        stream.Write(bytes, 0, bytes.Length);
                        // The reply starts with a 4-byte length read with BitConverter, in machine
                        // byte order. With a length of 20, reply is 24 bytes: the header plus 20
                        // body bytes. The whole frame goes to Packet, so the length counts the
                        // body only.
                        byte[] header = ReadExactly(stream, 4);
                        int length = BitConverter.ToInt32(header, 0);
                        byte[] reply = new byte[length + 4];
                        Array.Copy(header, reply, 4);
                        Array.Copy(ReadExactly(stream, length), 0, reply, 4, length);
                        response = new Packet(reply);
                    }
                }
            }
            catch (Exception e)
            {
                // Any failure to connect, send, read or parse the reply becomes ErrorCode
                // "error_connection" with the original message; the original exception is not kept
                // as InnerException.
                throw new BoostServiceException("error_connection", e.Message);
            }

            // Error keys are checked outside the try, so these exceptions are not caught above and
            // relabelled as connection errors.
            string error = response["error"];
            if (!string.IsNullOrEmpty(error))
            {
                if (error == "error_flex")
                {
                    // A missing or non-numeric status leaves 0.
                    int status;
                    int.TryParse(response["status"], out status);
                    throw new BoostServiceFlexException(status, response["errorinfostring"]);
                }
                // When exceptionmsg is absent, the exception's Message falls back to the error
                // code.
                throw new BoostServiceException(error, response["exceptionmsg"]);
            }
            return response;
        }

        private static byte[] ReadExactly(Stream stream, int count)
        {
            byte[] buffer = new byte[count];
            int read = 0;
            // Stream.Read may return fewer bytes than asked, so it loops until count bytes arrive.
            // A return of 0 means the peer closed early; it is reported as IOException, which Send
            // turns into error_connection.
            while (read < count)
            {
                int n = stream.Read(buffer, read, count - read);
                if (n <= 0)
                {
                    throw new IOException("Connection closed by the helper service.");
                }
                read += n;
            }
            return buffer;
        }
    }
}
