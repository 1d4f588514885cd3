/*
 * Runs a background service that starts several workers, keeps a watcher per removable drive and
 * answers loopback TCP requests. OnStart and OnStop bracket everything with the started flag.
 * OnStart launches a Tranceiver thread that binds the first free port in TcpPortArray and passes
 * each decoded Packet to CommandProcessor. Drive watchers live in removableDrives, and both
 * PollDrives and eject notifications update it under a lock. OnStop shuts the workers down and
 * then sends a "stop" packet to its own port, which wakes the blocked accept call.
 */
namespace TorvaZa.SolviTo.FTActivationBoost
{
	using System;
	using System.Collections;
	using System.Collections.Generic;
	using System.IO;
	using System.Net;
	using System.Net.Sockets;
	using System.Threading;
	
	using FTACommon;

	internal class BoostController
	{
		private bool started = false;
		private ITrace tracer;
		/// <summary>
		/// Maps an upper-case drive letter to its watcher; every read or change happens under
		/// lock(removableDrives).
		/// </summary>
		Dictionary<string, RemovableDriveFileWatcher> removableDrives = new Dictionary<string, RemovableDriveFileWatcher>();
		/// <summary>
		/// Letters seen by the last scan; PollDrives compares each new scan against this set.
		/// </summary>
		HashSet<string> previousDrives = new HashSet<string>();
		private DongleWatcher dongleWatcher;
		private FlexControl flexControl;
		private AutoServerRefresher serverRefresher;
		private DongleStarter dongleStarter;
		private BorrowSync borrowSync;
		private IUserList userList;
		private Broadcast broadcast;
		
		private PathSync pathSync;
		private RegistryOp regOp;
		private ISearchPathStore searchPathStore;
		/// <summary>
		/// Tried in array order by Tranceiver; the first port that binds wins.
		/// </summary>
		int[] TcpPortArray = new int[] {54967, 54977, 54987, 55967, 55977, 55987, 61967, 61977, 61987};
		/// <summary>
		/// Port the listener actually bound; OnStop connects here to deliver its stop packet.
		/// </summary>
		int tcpPortUsed = 54967;
		/// <summary>
		/// Creates each collaborator once and hands shared instances (regOp, broadcast,
		/// flexControl, pathSync) to several others, so pathSync must exist before searchPathStore.
		/// </summary>
		public BoostController(ITrace tracer)
		{
			this.tracer = tracer;
			regOp = new RegistryOp();
			userList = new UserList();
			broadcast = new Broadcast(tracer, regOp);
			dongleWatcher = new DongleWatcher(tracer);
			dongleWatcher.DongleEvent += new EventHandler<DongleEventArgs>(HandleDongleEvents);
			flexControl = new FlexControl(tracer, broadcast);
			dongleStarter = new DongleStarter(flexControl, regOp, tracer);
			serverRefresher = new AutoServerRefresher(flexControl, tracer);
			ICrutch crutch = new Crutch();
			borrowSync = new BorrowSync(tracer, crutch, userList);
			pathSync = new PathSync(tracer, userList);
			searchPathStore = new SearchPathStore(tracer, regOp, broadcast, pathSync);
			
			// hacking in the static fields here is ugly.
			CommandProcessor.Tracer = tracer;
			// CommandProcessor reads these statics while handling packets, so they must be set
			// before OnStart starts the Tranceiver thread.
			CommandProcessor.RegistryOp = regOp;
			CommandProcessor.FileOp = new FileOp(tracer);
			CommandProcessor.FlexControl = flexControl;
			CommandProcessor.PathSync = pathSync;
			CommandProcessor.Broadcast = broadcast;
			CommandProcessor.BorrowSync = borrowSync;
			CommandProcessor.SearchPathStore = searchPathStore;
		}
		
		public void OnStart()
		{
			// A repeated OnStart is a no-op until OnStop clears the flag.
			if (started)
			{
				return;
			}
			started = true;
			tracer.Trace("service starting");
			ThreadStart threadStart = new ThreadStart(Tranceiver);
			Thread thread = new Thread(threadStart);
			thread.Name = "FTActivationBoost Tranceiver";
			thread.Start();
			serverRefresher.Start();
			dongleWatcher.Start();
			dongleStarter.Start();
			borrowSync.Start();
			pathSync.Start();
			InitRemovableDrives();
		}
		
		public void OnStop()
		{
			if (!started)
			{
				return;
			}
			// Stops the workers in the reverse order OnStart started them.
			tracer.Trace("service stopping");
			pathSync.Stop();
			borrowSync.Stop();
			dongleStarter.Stop();
			dongleWatcher.Stop();
			serverRefresher.Stop();
			ClearRemovableDrives();
			try
			{
				using ( TcpClient client = new TcpClient() )
				{
					// The listener thread is blocked in AcceptTcpClient, so opening a connection
					// and sending "stop" is what lets it leave its loop; failures here are only
					// traced.
					client.Connect(IPAddress.Loopback, tcpPortUsed);
	
					using (NetworkStream stream = client.GetStream())
					{
						//send stop command to tranceiver
						Packet packet = new Packet();
						packet["command"] = "stop";
						SendBytes(stream, packet.GetBytes());
					}
				}
			}
			catch (Exception e)
			{
				tracer.Trace("BoostController.OnStop exception while sending stop command:\n\"{0}\"", e);
			}
			broadcast.Close();
			started = false;
			
		}
		
		private void HandleDongleEvents(object sender, DongleEventArgs e)
		{
			if (flexControl!=null)
			{
				// Any dongle event makes flexControl reread lazily.
				flexControl.LazyReread();
			}
		}
		
		/// <summary>
		/// Finds the watcher whose device-notification handle matches, then removes and disposes
		/// it. previousDrives keeps the letter, so a later poll that no longer sees the drive
		/// reaches OnDriveRemoved, which returns at its ContainsKey check.
		/// </summary>
		public void OnDriveEjectRequest(IntPtr deviceNotifyHandle)
		{
			RemovableDriveFileWatcher victim;
			lock(removableDrives)
			{
				victim = null;
				foreach (RemovableDriveFileWatcher entry in removableDrives.Values)
				{
					if (entry.DeviceNotifyHandle == deviceNotifyHandle)
					{
						victim = entry;
						break;
					}
				}
				if (victim != null)
				{
					tracer.Trace("BoostController.OnDriveEjectRequest for drive {0}:", victim.DriveName);
					removableDrives.Remove(victim.DriveName);
					victim.Dispose();
				}
			}
		}
		
		//kind of a last resort mechanism to track changes to the presence or absence of removable drives in the system
		internal void PollDrives()
		{
			// Takes previousDrives before removableDrives (inside OnDriveRemoved/OnDriveInserted),
			// the same order InitRemovableDrives uses.
			lock(previousDrives)
			{
				HashSet<string> currentDrives = new HashSet<string>();
				IEnumerable<DriveInfo> drives = PathList.GetRemovableDrives();
				foreach (DriveInfo drive in drives)
				{
					// Reduces a root name such as "e:\" to "E" so keys match InitRemovableDrives.
					currentDrives.Add(drive.Name.Substring(0,1).ToUpper());
				}
				
				// Example: previous {E,F} and current {F,G} give removed {E} and inserted {G}.
				HashSet<string> removed = new HashSet<string>(previousDrives);
				removed.ExceptWith(currentDrives);
				foreach (string driveLetter in removed)
				{
					tracer.Trace("BoostController.PollDrives detected drive {0} removal", driveLetter);
					OnDriveRemoved(driveLetter);
				}
				
				HashSet<string> inserted = new HashSet<string>(currentDrives);
				inserted.ExceptWith(previousDrives);
				foreach (string driveLetter in inserted)
				{
					tracer.Trace("BoostController.PollDrives detected drive {0} insertion", driveLetter);
					OnDriveInserted(driveLetter);
				}
				
				previousDrives = currentDrives;
			}
		}
		
		private void DeleteHiddenDongleFiles()
		{
			// Deletes only top-level *.lic files; a file that fails to delete is traced and
			// skipped.
			if (Directory.Exists(PathElementLocal.HiddenDongleFolder))
			{
				string[] files = Directory.GetFiles(PathElementLocal.HiddenDongleFolder, "*.lic", SearchOption.TopDirectoryOnly);
				foreach (string licFileName in files)
				{
					try
					{
						File.Delete(licFileName);
					}
					catch (Exception e)
					{
						tracer.Trace("BoostController.InitRemovableDrives delete failed for \"{0}\"; {1}", licFileName, e.Message);
					}
				}
			}
		}
		
		private void InitRemovableDrives()
		{
			// Clears leftover .lic files before the first scan; ClearRemovableDrives does the same
			// on stop.
			DeleteHiddenDongleFiles();
			
			lock (previousDrives)
			{
				lock (removableDrives)
				{
					IEnumerable<DriveInfo> drives = PathList.GetRemovableDrives();
					foreach (DriveInfo drive in drives)
					{
						string driveLetter = drive.Name.Substring(0,1).ToUpper();
						RemovableDriveFileWatcher driveWatcher = new RemovableDriveFileWatcher(driveLetter, tracer);
						removableDrives[driveLetter] = driveWatcher;
						// Seeds previousDrives so the first PollDrives reports only drives that
						// change after startup.
						previousDrives.Add(driveLetter);
					}
				}
			}
		}
		
		private void ClearRemovableDrives()
		{
			lock (removableDrives)
			{
				foreach(RemovableDriveFileWatcher drive in removableDrives.Values)
				{
					drive.Dispose();
				}
				removableDrives.Clear();
				DeleteHiddenDongleFiles();
			}
		}
		
		private void OnDriveInserted(string driveLetter)
		{
			lock (removableDrives)
			{
				// A letter that is already tracked keeps its existing watcher.
				if (removableDrives.ContainsKey(driveLetter)) return;
				RemovableDriveFileWatcher drive = new RemovableDriveFileWatcher(driveLetter, tracer);
				removableDrives[driveLetter] = drive;
			}
		}
		
		private void OnDriveRemoved(string driveLetter)
		{
			RemovableDriveFileWatcher drive;
			lock (removableDrives)
			{
				if (!removableDrives.ContainsKey(driveLetter)) return;
				drive = removableDrives[driveLetter];
				removableDrives.Remove(driveLetter);
				drive.Dispose();
			}
		}
		
		private void SendBytes(NetworkStream stream, byte[] packetData)
		{
			// Null, empty or unwritable input sends nothing and raises no error.
			if (!stream.CanWrite) return;
			if (packetData == null) return;
			if (packetData.Length < 1) return;
			stream.Write(packetData, 0, packetData.Length);
		}
		
		/// <summary>
		/// Reads until the 4-byte length prefix at the start is satisfied, the peer sends 0 bytes,
		/// or an exception such as the 10 s receive timeout occurs; any bytes collected so far are
		/// returned.
		/// </summary>
		private byte[] ReceiveBytes(int rxBufferSize, NetworkStream stream)
		{
			byte[] packetData = new byte[0];
			if (!stream.CanRead) return packetData;
			using(MemoryStream mem = new MemoryStream())
			{
				int totalBytesRead = 0;
				int totalBytesExpected = 0;
				byte[] rxBuffer = new byte[rxBufferSize];
				int bytesRead = 0;
				while(true)
				{
					try
					{
						bytesRead = stream.Read(rxBuffer, 0, rxBufferSize);
						if(totalBytesExpected == 0 && bytesRead >= 4)
						{
							totalBytesExpected = BitConverter.ToInt32(rxBuffer, 0);
							if(bytesRead >= 5)
							{
								mem.Write(rxBuffer, 0, bytesRead);
								totalBytesRead = bytesRead;
								tracer.Trace("...{0} bytes received in initial packet", bytesRead);
								tracer.Trace("...{0} bytes expected in payload", totalBytesExpected);
							}
						}
						else if (bytesRead > 0)
						{
							mem.Write(rxBuffer, 0, bytesRead);
							totalBytesRead += bytesRead;
						}
						else
						{
							tracer.Trace("...Breaking out of receive loop because 0 bytes received");
							break;
						}
						
						// The expected count is compared with totals that include the prefix
						// bytes. Example: prefix 300 with a first read of 200 continues; a second
						// read of 100 reaches 300 and stops.
						if(totalBytesRead >= totalBytesExpected)
						{
							tracer.Trace("...Breaking out of receive loop because all expected bytes received");
							break;
						}
					}
					catch (Exception exception)
					{
						tracer.Trace("...Breaking out of receive loop because of {0}", exception.ToString());
						tracer.Trace("...\"{0}\"", exception.Message);
						break;
					}
				}
				packetData = mem.ToArray();
			}
			return packetData;
		}
		
		private void SetTcpPortUsed(int port)
		{
			tcpPortUsed = port;
			// Publishes the chosen port as the "Helper TCP Port" registry value.
			regOp.HKLMWrite(
				@"Software\Fenlevio Software\Solvito Activation", "Helper TCP Port",
				port.ToString(), "REG_DWORD", false);
		}
		
		private void Tranceiver()
		{
			TcpListener listener = null;
			// This local flag (not the field) records whether the listener bound, so finally stops
			// only a started listener.
			bool started = false;
			
			try
			{
				for(int i = 0; i < TcpPortArray.Length; i++)
				{
					int testPort = TcpPortArray[i];
					try
					{
						listener = new TcpListener(IPAddress.Loopback, testPort);
						listener.Start(10);
						started = true;
						SetTcpPortUsed(testPort);
						tracer.Trace("server listening on tranceiver thread using TCP port {0}", testPort);
						break;
					}
					catch (Exception exception)
					{
						tracer.Trace("failed to open TCP port {0}", testPort);
						// When the last port fails, the exception is rethrown; the outer catch
						// traces it and the thread ends.
						if(i + 1 >= TcpPortArray.Length)
						{
							throw exception;
						}
						else
						{
							continue;
						}
					}
				}
				
				while (true)
				{
					using (TcpClient accepted = listener.AcceptTcpClient())
					{
						using(NetworkStream stream = accepted.GetStream())
						{
							tracer.Trace("connection accepted");
							accepted.SendTimeout = 10000;
							accepted.ReceiveTimeout = 10000;
							
							byte[] rxPacketData = ReceiveBytes(accepted.ReceiveBufferSize, stream);
						
							Packet request;
							try
							{
								// Bytes that fail to parse give a null request, and the connection
								// closes without a reply.
								request = new Packet(rxPacketData);
							}
							catch (Exception)
							{
								request = null;
							}
							if (request != null)
							{
								Packet response;
								// A false result ends the accept loop and so the whole thread.
								if (!CommandProcessor.ProcessPacket(request, out response))
								{
									break;
								}
								try
								{
									if (response != null && response.GetBytes().Length > 0)
									{
										SendBytes(stream, response.GetBytes());
									}
								}
								catch (SocketException)
								{
									tracer.Trace("failure sending to client; abandoning response");
								}
							}
						}
					}
				}
			}
			catch (Exception exception)
			{
				tracer.Trace("exception took out tranceiver: \"{0}\"", exception);
			}
			finally
			{
				try
				{
					if (started)
					{
						listener.Stop();
					}
				}
				catch (Exception e)
				{
					tracer.Trace("exception stopping listener: \"{0}\"",e.Message);
				}
				tracer.Trace("tranceiver thread exiting");
			}
		}
		
	}
}
