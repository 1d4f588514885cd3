using System;
using System.Collections.Generic;
using System.Globalization;
using System.ComponentModel;
using System.Management;
using System.Security;
using System.Reflection;
using TorvaZa.SolviTo.FTACommon;

namespace TorvaZa.SolviTo.FTActivationBoost
{
	/// <summary>
	/// This class performs server operations requested by a remote client.
	/// </summary>
	internal static class CommandProcessor
	{
		private static PathSync pathSync;
		private static Broadcast broadcast;

		#region Setters

		public static PathSync PathSync { set { pathSync = value; } }
		public static Broadcast Broadcast { set { broadcast = value; } }
		public static ITrace Tracer { set { tracer = value; } }
		public static IRegistryOp RegistryOp { set { registryOp = value; } }
		public static IFileOp FileOp { set { fileOp = value; } }
		public static IFlexControl FlexControl { set { flexControl = value; } }
		public static BorrowSync BorrowSync { set { borrowSync = value; } }
		public static ISearchPathStore SearchPathStore { set { searchPathStore = value; } }

		#endregion

		/// <summary>
		/// This is the provision for handling non-standard packets, and it effects
		/// dispatch by abstracting the operations objects. This processor comprises
		/// a private implementation of ITrace, which can be injected via the Tracer
		/// property by the service instance constructor. The PathSync object is
		/// used for remote operations related to the Path, and Broadcast is similarly
		/// for remote operations related to the Broadcast setting. Each of IRegistryOp,
		/// IFileOp, IFlexControl, BorrowSync, and ISearchPathStore are interfaces to
		/// an operations abstraction, which can effect the correct application of
		/// dispatched command based upon differences in a testing or null
		/// environment. 
		/// </summary>
		#region Private Members

		/// <summary>
		/// Private, trivial implementation of <see cref="ITrace"/>. The default tracer
		/// </summary>
		private class NullTracer : TraceBase
		{
			/// <summary>
			/// Null refers to the no-op. This refers to the fact that no trace occurs.
			/// </summary>
			public override void Trace(string message)
			{
				// Null implementation, no-op
			}
		}

		/// <summary>
		/// As ITrace is instantiated to the NullTracer and must be filled by a 
		/// call to Tracer (the setter method), the other non provision
		/// objects must also point to either null or testing (stub method) 
		/// implementations.
		/// </summary>
		private static ITrace tracer = new NullTracer();
		private static IRegistryOp registryOp = null;
		private static IFileOp fileOp = null;
		private static IFlexControl flexControl = null;
		private static BorrowSync borrowSync = null;
		private static ISearchPathStore searchPathStore = null;
		#endregion

		#region Command processor
		public static bool ProcessPacket(Packet request, out Packet response)
		{
			response = null;

			if (request == null)
				return true;

			string command = request["command"];
			if (string.IsNullOrEmpty(command))
			{
				tracer.Trace("received invalid packet \"{0}\"", Truncate(request.ToString(), 80));
				return true;
			}

			switch (command)
			{
				case "getinfo":
					tracer.Trace("received a getinfo command");
					response = CommandGetInfo();
					break;

				case "writefile":
					tracer.Trace("received a writefile command");
					response = CommandWriteFile(request);
					break;

				case "readfile":
					tracer.Trace("received a readfile command");
					response = CommandReadFile(request);
					break;

				case "deletefile":
					tracer.Trace("received a deletefile command");
					response = CommandDeleteFile(request);
					break;

				case "renamefile":
					tracer.Trace("received a renamefile command");
					response = CommandRenameFile(request);
					break;

				case "writeregkey":
					tracer.Trace("received a writeregkey command");
					response = CommandWriteRegKey(request);
					break;

				case "deleteregkey":
					tracer.Trace("received a deleteregkey command");
					response = CommandDeleteRegKey(request);
					break;

				case "readregkey":
					tracer.Trace("received a readregkey command");
					response = CommandReadRegKey(request);
					break;

				case "startflexservice":
					tracer.Trace("received a startflexservice command");
					response = CommandStartFlexService();
					break;

				case "stopflexservice":
					tracer.Trace("received a stopflexservice command");
					response = CommandStopFlexService();
					break;

				case "rereadflexservice":
					tracer.Trace("received a rereadflexservice command");
					response = CommandRereadFlexService();
					break;

				case "setfileassociations":
					tracer.Trace("received a setfileassociations command");
					response = CommandSetFileAssociations(request);
					break;

				case "flexborrow":
					tracer.Trace("received a flexborrow command");
					response = CommandFlexBorrow(request);
					break;

				case "flexreturn":
					tracer.Trace("received a flexreturn command");
					response = CommandFlexReturn(request);
					break;

				case "enumflexborrows":
					tracer.Trace("received an enumflexborrows command");
					response = CommandEnumerateFlexBorrows(request);
					break;

				case "propagatesharedborrow":
					tracer.Trace("received a propagatesharedborrow command");
					response = CommandPropagateSharedBorrow(request);
					break;

				case "returncleanup":
					tracer.Trace("received a returncleanup command");
					response = CommandReturnCleanup(request);
					break;

				case "enumactivationfiles":
					tracer.Trace("received a enumactivationfiles command");
					response = CommandEnumActivationFiles(request);
					break;

				case "copyfile":
					tracer.Trace("received a copyfile command");
					response = CommandCopyFile(request);
					break;

				case "readsearchpath":
					tracer.Trace("received a readsearchpath command");
					response = CommandReadSearchPath(request);
					break;

				case "writesearchpath":
					tracer.Trace("received a writesearchpath command");
					response = CommandWriteSearchPath(request);
					break;

				case "stop":
					tracer.Trace("received a stop command");
					return false;

				default:
					response = ErrorCodePacket("error_unknown_command");
					tracer.Trace("received unrecognized command \"{0}\"", command);
					break;
			}

			return true;
		}
		#endregion


		/// <summary>
		/// getinfo --> which version of this service the tool is currently connecting to
		/// </summary>
		#region CommandGetInfo

		/// <summary>
		/// GetInfo(): This method returns a Packet containing the current version of service
		/// The request argument is not used.
		/// </summary>
		private static Packet CommandGetInfo()
		{
			string version = "?";
			try
			{
				version = Assembly.GetExecutingAssembly().GetName().Version.ToString();
			}
			catch
			{
			}

			Packet info = new Packet();
			info["version"] = version;

			tracer.Trace("CommandGetInfo returning version {0}", version);
			return info;
		}
		#endregion

		/// <summary>
		/// writefile --> write a file(specify file path,file name and file value)
		/// </summary>
		#region CommandWriteFile

		/// <summary>
		/// WriteFile(): This method writes a file containing license data, or appends data to a text file.
		/// </summary>
		private static Packet CommandWriteFile(Packet request)
		{
			// Check request parameters.               
			string path = request["path"];
			if (string.IsNullOrEmpty(path))
				return ErrorCodePacket("error_path_unspecified");

			bool append = !(request["append"] == null);

			string name = request["name"];
			if (string.IsNullOrEmpty(name))
				return ErrorCodePacket("error_name_unspecified");
			else if (append)
			{
				if (!IsFileNameApproved(name, ".TXT"))
					return ErrorCodePacket("error_disallowed_file");

				tracer.Trace("will attempt to append data to file \"{0}\"", name);
			}
			else
			{
				if (!IsFileNameApproved(name, ".LIC", ".OPT", "._L1"))
					return ErrorCodePacket("error_disallowed_file");

				tracer.Trace("will attempt to write file \"{0}\"", name);
			}

			byte[] data = request.DataAttachment;
			if (data == null || data.Length < 1)
				return ErrorCodePacket("error_data_unspecified");

			// Write the file.
			WriteStatus writeStatus;
			try
			{
				writeStatus = fileOp.WriteFile(path, name, data, append);
				switch (writeStatus)
				{
					case WriteStatus.Success:
						// Everything went OK. Setup a return packet and return it to the caller.
						return SuccessPacket("CommandWriteFile");

					case WriteStatus.AccessDenied:
						return ErrorCodePacket("error_security");

					case WriteStatus.DoesntExistAndCantCreate:
						return ErrorCodePacket("error_cant_create_path");

					case WriteStatus.Failure:
						return ErrorCodePacket("error_cant_write_file");

					case WriteStatus.Invalid:
						return ErrorCodePacket("error_invalid_path");

					case WriteStatus.NotAbsolute:
						return ErrorCodePacket("error_path_not_absolute");

					case WriteStatus.TooLong:
						return ErrorCodePacket("error_path_too_long");

					case WriteStatus.MaxFileLengthExceeded:
						return ErrorCodePacket("error_file_too_big");

					default:
						return ErrorCodePacket("error_unknown");

				}
			}
			catch (Exception e)
			{
				// Uhoh. We have to stop here.
				return ErrorCodePacket("error_unknown", e.Message);
			}
			
		}
		#endregion

		/// <summary>
		/// readfile --> read file(specify file path,file name)
		/// </summary>
		#region CommandReadFile

		/// <summary>
		/// ReadFile(): This method reads a license file or an option file and
		/// returns its contents as the data attachment.
		/// </summary>
		private static Packet CommandReadFile(Packet request)
		{
			// Check request parameters.               
			string path = request["path"];
			if (string.IsNullOrEmpty(path))
				return ErrorCodePacket("error_path_unspecified");

			string name = request["name"];
			if (string.IsNullOrEmpty(name))
				return ErrorCodePacket("error_name_unspecified");

			if (!IsFileNameApproved(name, ".LIC", ".OPT"))
				return ErrorCodePacket("error_disallowed_file");

			// Read the file.
			byte[] fileData = null;
			ReadStatus readStatus;
			Packet packet;
			try
			{
				readStatus = fileOp.ReadFile(path, name, out fileData);

				switch (readStatus)
				{
					case ReadStatus.Success:
						break;

					case ReadStatus.AccessDenied:
						return ErrorCodePacket("error_security");

					case ReadStatus.Failure:
						return ErrorCodePacket("error_cant_read_file");

					case ReadStatus.Invalid:
						return ErrorCodePacket("error_invalid_path");

					case ReadStatus.TooLong:
						return ErrorCodePacket("error_path_too_long");

					case ReadStatus.MaxFileLengthExceeded:
						return ErrorCodePacket("error_file_too_big");

					case ReadStatus.NotFound:
						return ErrorCodePacket("error_not_found");

					default:
						return ErrorCodePacket("error_unknown");
				}
			}
			catch (Exception e)
			{
				return ErrorCodePacket("error_unknown", e.Message);
			}

			// Setup a return packet and return it to the caller.
			if (fileData == null)
				return ErrorCodePacket("error_unknown", "Null data returned.");

			packet = new Packet();
			try
			{
				packet.DataAttachment = fileData;
				tracer.Trace("CommandReadFile successfully returning {0} bytes of file data.", fileData.Length);
				return packet;
			}
			catch
			{
				return ErrorCodePacket("error_data_conversion");
			}
		}
		#endregion

		/// <summary>
		/// deletefile --> Delete file(specify file path,and file name)
		/// </summary>
		#region CommandDeleteFile

		/// <summary>
		/// DeleteFile(): This method deletes a file containing license data. Binaries may not be deleted.
		/// </summary>
		private static Packet CommandDeleteFile(Packet request)
		{
			// Check request parameters.               
			string path = request["path"];
			if (string.IsNullOrEmpty(path))
				return ErrorCodePacket("error_path_unspecified");

			string name = request["name"];
			if (string.IsNullOrEmpty(name))
				return ErrorCodePacket("error_name_unspecified");

			if (!IsFileNameApproved(name, ".LIC", ".OPT", "._L1", "._L2"))
				return ErrorCodePacket("error_disallowed_file"); 

			// Delete the file.
			DeleteRenameStatus deleteStatus;
			try
			{
				deleteStatus = fileOp.DeleteFile(path, name);
				switch (deleteStatus)
				{
					case DeleteRenameStatus.Success:
						// Everything went OK. Setup a return packet and return it to the caller.
						return SuccessPacket("CommandDeleteFile");

					case DeleteRenameStatus.AccessDenied:
						return ErrorCodePacket("error_security");

					case DeleteRenameStatus.InUse:
						return ErrorCodePacket("error_in_use");

					case DeleteRenameStatus.Invalid:
						return ErrorCodePacket("error_invalid_path");

					case DeleteRenameStatus.NotFound:
						return ErrorCodePacket("error_not_found");

					case DeleteRenameStatus.TooLong:
						return ErrorCodePacket("error_path_too_long");

					default:
						return ErrorCodePacket("error_unknown");
				}
			}
			catch (Exception e)
			{
				// Uhoh. We have to stop here.
				return ErrorCodePacket("error_unknown", e.Message);
			}
		}
		#endregion

		/// <summary>
		/// renamefile --> rename file(specify file path,old name,new name)
		/// </summary>
		#region CommandRenameFile

		/// <summary>
		/// This method renames a file containing license data. 
		/// </summary>
		private static Packet CommandRenameFile(Packet request)
		{
			// Check request parameters.               
			string path = request["path"];
			if (string.IsNullOrEmpty(path))
				return ErrorCodePacket("error_path_unspecified");

			string name = request["name"];
			if (string.IsNullOrEmpty(name))
				return ErrorCodePacket("error_name_unspecified");

			if (!IsFileNameApproved(name, ".LIC", "._L1", "._L2"))
				return ErrorCodePacket("error_disallowed_file");

			string newName = request["newname"];
			if (string.IsNullOrEmpty(newName))
				return ErrorCodePacket("error_new_name_unspecified");

			if (!IsFileNameApproved(newName, ".LIC", "._L1", "._L2"))
				return ErrorCodePacket("error_disallowed_file");

			// Rename the file.
			DeleteRenameStatus renameStatus;
			try
			{
				renameStatus = fileOp.RenameFile(path, name, newName);
				switch (renameStatus)
				{
					case DeleteRenameStatus.Success:
						// Everything went OK. Setup a return packet and return it to the caller.
						return SuccessPacket("CommandRenameFile");

					case DeleteRenameStatus.AccessDenied:
						return ErrorCodePacket("error_security");

					case DeleteRenameStatus.InUse:
						return ErrorCodePacket("error_in_use");

					case DeleteRenameStatus.Invalid:
						return ErrorCodePacket("error_invalid_path");

					case DeleteRenameStatus.NotFound:
						return ErrorCodePacket("error_not_found");

					case DeleteRenameStatus.TooLong:
						return ErrorCodePacket("error_path_too_long");

					default:
						return ErrorCodePacket("error_unknown");
				}
			}
			catch (Exception e)
			{
				// Uhoh. We have to stop here.
				return ErrorCodePacket("error_unknown", e.Message);
			}
		}
		#endregion

		/// <summary>
		/// enumactivationfiles --> Enumerate the activation .lic files in the specified 
		/// activation file store from which the current workstation will be able to
		/// activate software.
		/// </summary>
		#region CommandEnumActivationFiles

		/// <summary>
		/// EnumActivationFiles(): This method enumerates the activation files available to the current 
		/// workstation to which it can activate software.
		/// </summary>
		private static Packet CommandEnumActivationFiles(Packet request)
		{
			// Check request parameters.               
			var path = request["path"];
			if (string.IsNullOrEmpty(path))
				return ErrorCodePacket("error_path_unspecified");

			// Enumerate the path.
			IEnumerable<string> items;
			EnumStatus enumStatus;
			try
			{
				enumStatus = fileOp.EnumerateActivationFiles(path, out items);
				switch (enumStatus)
				{
					case EnumStatus.Success:
						break;

					case EnumStatus.AccessDenied:
						return ErrorCodePacket("error_security");

					case EnumStatus.Invalid:
						return ErrorCodePacket("error_invalid_path");

					case EnumStatus.TooLong:
						return ErrorCodePacket("error_path_too_long");

					case EnumStatus.NotFound:
						return ErrorCodePacket("error_not_found");


					default:
						return ErrorCodePacket("error_unknown");
				}

				// Setup a return packet and pack it up with the info we've got.
				Packet response = new Packet();
				int itemCount = 0;
				foreach (string item in items)
				{
					string itemKey =
						string.Format("file_{0}", itemCount.ToString());
					response[itemKey] = item;
					itemCount++;
				}

				if (itemCount > 0)
					return response;
			}
			catch (Exception e)
			{
				return ErrorCodePacket("error_unknown", e.Message);
			}

			return SuccessPacket("CommandEnumActivationFile");
		}
		#endregion

		/// <summary>
		/// copyfile --> Copies the specified .lic file from one directory to another
		/// and returns the resulting file name.
		/// </summary>
		#region CommandCopyFile

		/// <summary>
		/// CopyFile(): This method copies the LIC files from activation files store
		/// </summary>
		private static Packet CommandCopyFile(Packet request)
		{
			// Check request parameters.               
			string toPath = request["topath"];
			if (string.IsNullOrEmpty(toPath))
				return ErrorCodePacket("error_path_unspecified");

			string fromPath = request["frompath"];
			if (string.IsNullOrEmpty(fromPath))
				return ErrorCodePacket("error_path_unspecified");

			string orgName = request["name"];
			if (string.IsNullOrEmpty(orgName))
				return ErrorCodePacket("error_name_unspecified");

			if (!IsFileNameApproved(orgName, ".LIC"))
				return ErrorCodePacket("error_disallowed_file");

			// Copy the file.
			string newName = "";
			CopyStatus copyStatus;
			try
			{
				copyStatus = fileOp.CopyFile(orgName, fromPath, toPath, out newName);
				switch (copyStatus)
				{
					case CopyStatus.Success:
						// Everything went OK. Setup a return packet and pack it up with the info we've got.
						Packet response = new Packet();
						response["name"] = newName;
						return response;

					case CopyStatus.AccessDenied:
						return ErrorCodePacket("error_security");

					case CopyStatus.Invalid:
						return ErrorCodePacket("error_invalid_path");

					case CopyStatus.NotFound:
						return ErrorCodePacket("error_not_found");

					case CopyStatus.TooLong:
						return ErrorCodePacket("error_path_too_long");

					default:
						return ErrorCodePacket("error_unknown");
				}
			}
			catch (Exception e)
			{
				// Uhoh. We have to stop here.
				return ErrorCodePacket("error_unknown", e.Message);
			}
		}
		#endregion

		/// <summary>
		/// writeregkey --> Write the specified registry value for the given regkey and value name
		/// </summary>
		#region CommandWriteRegKey

		/// <summary>
		/// CommandWriteRegKey(): This method writes the registry value for the given regkey, value name, and value data
		/// </summary>
		private static Packet CommandWriteRegKey(Packet request)
		{
			// Check request parameters.               
			string keyPath = request["key"];
			if (string.IsNullOrEmpty(keyPath))
				return ErrorCodePacket("error_path_unspecified");

			string name = request["name"];
			if (name == null) // not IsNullOrEmpty
				return ErrorCodePacket("error_name_unspecified");

			string value = request["value"];
			if (value == null) // not IsNullOrEmpty
				return ErrorCodePacket("error_value_unspecified");

			string kind = request["kind"];
			if (kind == null) // not IsNullOrEmpty
				return ErrorCodePacket("error_kind_unspecified");

			kind = kind.ToUpper(CultureInfo.InvariantCulture);

			string noCreate = request["nocreate"];
			bool doNotCreate = !(noCreate == null);

			if (!IsRegistryKeyAllowed(keyPath, name))
				return ErrorCodePacket("error_disallowed_key");

			// Go do registry related stuff
			try
			{
				registryOp.HKLMWrite(keyPath, name, value, kind, doNotCreate);
			}
			catch (ArgumentException)
			{
				return ErrorCodePacket("error_invalid_path");
			}
			catch (SecurityException)
			{
				return ErrorCodePacket("error_security");
			}
			catch (UnauthorizedAccessException)
			{
				return ErrorCodePacket("error_security");
			}
			catch (Exception e)
			{
				// We need these in order of specific to general.
				if (doNotCreate && Equivalent(e.Message, "nullreturn"))
					return ErrorCodePacket("error_not_found");

				return ErrorCodePacket("error_unknown", e.Message);
			}

			return SuccessPacket("CommandWriteRegKey");
		}
		#endregion

		/// <summary>
		/// readregkey --> read the specified registry value for the given regkey and value name.
		/// </summary>
		#region CommandReadRegKey
		/// <summary>
		/// CommandReadRegKey(): This method reads the registry value for the given regkey and value name, and returns it
		/// </summary>
		private static Packet CommandReadRegKey(Packet request)
		{
			// Check request parameters.               
			object value = ""; // Start with empty string in case callee returns null
			string keyPath = request["key"];
			if (string.IsNullOrEmpty(keyPath))
				return ErrorCodePacket("error_path_unspecified");

			string name = request["name"];
			if (name == null) // not IsNullOrEmpty
				return ErrorCodePacket("error_name_unspecified");
			
			if (!IsRegistryKeyAllowed(keyPath, name))
				return ErrorCodePacket("error_disallowed_key");

			// Go do registry related stuff
			try
			{
				value = registryOp.HKLMRead(keyPath, name);
			}
			catch (ArgumentException)
			{
				return ErrorCodePacket("error_invalid_path");
			}
			catch (SecurityException)
			{
				return ErrorCodePacket("error_security");
			}
			catch (Exception e)
			{
				return ErrorCodePacket("error_unknown", e.Message);
			}

			// Setup a return packet and pack it up with the info we've got.
			if (value == null)
				return ErrorCodePacket("error_not_found");

			Packet response = new Packet();
			response["value"] = value.ToString();

			tracer.Trace("CommandReadRegKey returning value \"{0}\"", value.ToString());

			return response;
		}

		#endregion

		/// <summary>
		/// deleteregkey --> delete the specified regkey 
		/// </summary>
		#region CommandDeleteRegKey
		/// <summary>
		/// CommandDeleteRegKey(): This method deletes all of the specified regkey
		/// </summary>
		private static Packet CommandDeleteRegKey(Packet request)
		{
			// Check request parameters.               
			string keyPath = request["key"];
			if (string.IsNullOrEmpty(keyPath))
				return ErrorCodePacket("error_path_unspecified");

			if (!IsRegistryKeyDeleteAllowed(keyPath))
				return ErrorCodePacket("error_disallowed_key");

			// Go do registry related stuff
			try
			{
				registryOp.HKLMRecursiveDelete(keyPath);
			}
			catch (SecurityException)
			{
				return ErrorCodePacket("error_security");
			}
			catch (UnauthorizedAccessException)
			{
				return ErrorCodePacket("error_security");
			}
			catch (Exception e)
			{
				return ErrorCodePacket("error_unknown", e.Message);
			}

			return SuccessPacket("CommandDeleteRegKey");
		}

		#endregion

		/// <summary>
		/// readsearchpath --> Read the search path settings
		/// </summary>
		#region CommandReadSearchPath

		/// <summary>
		/// Reads the search path settings from the search path store and packs
		/// each path element into the response packet.
		/// </summary>
		private static Packet CommandReadSearchPath(Packet request)
		{
			try
			{
				Packet response = new Packet();

				PathList paths = searchPathStore.Read();
				response["baseversion"] = paths.BaseVersion;

				int i = 0;
				foreach (PathElement path in paths)
				{
					string iAsString = i.ToString();
					response[string.Format("type_{0}", iAsString)] =
						(path is PathElementLocal) ? "local" : "server";
					response[string.Format("text_{0}", iAsString)] = path.Text;
					if (!string.IsNullOrEmpty(path.Alias))
						response[string.Format("alias_{0}", iAsString)] = path.Alias;
					response[string.Format("selected_{0}", iAsString)] =
						path.Selected ? "yes" : "no";
					i++;
				}

				return response;
			}
			catch (SecurityException e)
			{
				return ErrorCodePacket("error_security", e.Message);
			}
			catch (Exception e)
			{
				return ErrorCodePacket("error_unknown", e.Message);
			}
		}
		#endregion

		/// <summary>
		/// writesearchpath --> Write the search path settings
		/// </summary>		
		#region CommandWriteSearchPath

		/// <summary>
		/// Builds the search path settings from the request packet, writes them to
		/// the search path store, and then restarts or rereads Flex.
		/// </summary>
		private static Packet CommandWriteSearchPath(Packet request)
		{
			try
			{
				string baseVersion = request["baseversion"];
				if (string.IsNullOrEmpty(baseVersion))
					return ErrorCodePacket("error_baseversion_unspecified");

				PathList paths = new PathList();
				paths.BaseVersion = baseVersion;

				// We don't send an index value; we start at zero and stop looking
				// for more elements after we miss one.
				// Note that we hard-limit how many we can have, just to prevent from looking
				// forever if it turns out to be erroneously true that there's always at least
				// one more element left (e.g. through a bug in the sender).
				for (int i = 0; i < 100; i++)
				{
					string iAsString = i.ToString();
					string kind = request[string.Format("type_{0}", iAsString)];
					if (string.IsNullOrEmpty(kind))
						break;
					else if (kind != "local" && kind != "server")
						return ErrorCodePacket("error_invalid_type");

					string selectedValue = request[string.Format("selected_{0}", iAsString)];
					if (string.IsNullOrEmpty(selectedValue))
						break;
					else if (selectedValue != "yes" && selectedValue != "no")
						return ErrorCodePacket("error_invalid_select_state");

					bool selected = ("yes" == selectedValue);
					string text = request[string.Format("text_{0}", iAsString)];
					if (string.IsNullOrEmpty(text))
					{
						text = string.Empty;
						selected = false; // no point in making this one selected
					}

					// readsearchpath leaves out an empty alias, so a missing one is empty, not null
					string alias = request[string.Format("alias_{0}", iAsString)] ?? string.Empty;
					PathElement newPath;
					if ("local" == kind)
						newPath = new PathElementLocal(text, alias, selected);
					else
						newPath = new PathElementServer(text, alias, selected);

					paths.Add(newPath);
				}

				// Before writing, check whether the difference between what was there
				// before and what's being written should cause Flex to not only reread
				// but to restart, because it probably has servers coming and going.

				// Check the original info. This will tell us if we should restart Flex.
				PathList origPaths = searchPathStore.Read();
				bool restart = origPaths.WouldRequireServerRestart(paths);

				// Write the new info to the registry.
				searchPathStore.Write(paths);

				// Now that the registry has been updated, restart or reread Flex. 
				if (restart)
					flexControl.Restart();
				else
					flexControl.LazyReread();
			}
			catch (SearchPathSyncException e)
			{
				return ErrorCodePacket("error_sync", e.Message);
			}
			catch (SecurityException e)
			{
				return ErrorCodePacket("error_security", e.Message);
			}
			catch (Exception e)
			{
				return ErrorCodePacket("error_unknown", e.Message);
			}

			return SuccessPacket("writesearchpath");
		}

		#endregion

		/// <summary>
		/// startflexservice --> start FlexNet Licensing Service
		/// </summary>
		#region CommandStartFlexService

		///<summary>
		/// If the Flex license manager has been stopped, start it. Fail gracefully
		/// if the Service is in some strange unknown state.
		///</summary>
		private static Packet CommandStartFlexService()
		{
			try
			{
				flexControl.Start();
			}
			catch (Win32Exception)
			{
				return ErrorCodePacket("error_not_found");
			}
			catch (Exception e)
			{
				return ErrorCodePacket("error_unknown", e.Message);
			}

			return SuccessPacket("CommandStartFlexService");
		}

		#endregion

		/// <summary>
		/// StopFlexService --> stop FlexNet Licensing Service
		/// </summary>
		#region CommandStopFlexService

		///<summary>
		/// If the Flex license manager is running, stop it. Fail gracefully
		/// if the Service is in some strange unknown state.
		///</summary>
		private static Packet CommandStopFlexService()
		{
			try
			{
				flexControl.Stop();
			}
			catch (Win32Exception)
			{
				return ErrorCodePacket("error_not_found");
			}
			catch (Exception e)
			{
				return ErrorCodePacket("error_unknown", e.Message);
			}

			return SuccessPacket("CommandStopFlexService");
		}
		#endregion

		/// <summary>
		/// RereadFlexService --> make FlexNet Licensing Service reread its license files
		/// </summary>
		#region CommandRereadFlexService

		///<summary>
		/// Ask the Flex license manager to reread its license files. Fail gracefully
		/// if the Service is in some strange unknown state.
		///</summary>
		private static Packet CommandRereadFlexService()
		{
			try
			{
				flexControl.Reread();
			}
			catch (Win32Exception)
			{
				return ErrorCodePacket("error_not_found");
			}
			catch (Exception e)
			{
				return ErrorCodePacket("error_unknown", e.Message);
			}

			return SuccessPacket("CommandRereadFlexService");
		}
		#endregion

		/// <summary>
		/// SetFileAssociations --> associate a software extension with an application
		/// </summary>
		#region CommandSetFileAssociations

		private static Packet CommandSetFileAssociations(Packet request)
		{
			bool respectRegistry = !(request["respectregistry"] == null);
			string exeIconResource = request["iconresource"];
			try
			{
				registryOp.SetFileAssociations(
					respectRegistry,
					".lic",
					"licfile",
					"%SystemRoot%\\System32\\NOTEPAD.EXE %1",
					exeIconResource);
			}
			catch (UnauthorizedAccessException e)
			{
				return ErrorCodePacket("error_security", e.Message);
			}
			catch (SecurityException e)
			{
				return ErrorCodePacket("error_security", e.Message);
			}
			catch (Exception e)
			{
				return ErrorCodePacket("error_unknown", e.Message);
			}

			return SuccessPacket("CommandSetFileAssociations");
		}

		#endregion

		/// <summary>
		/// FlexBorrow --> Borrow the licenses owned by this flexlicensed software
		/// </summary>
		#region CommandFlexBorrow

		private static Packet CommandFlexBorrow(Packet request)
		{
			try
			{
				string feature = request["feature"];
				if (string.IsNullOrEmpty(feature))
					return ErrorCodePacket("error_feature_unspecified");

				string version = request["version"];
				if (string.IsNullOrEmpty(version))
					return ErrorCodePacket("error_version_unspecified");

				// The serial number is optional; default to an empty string
				// when none is supplied.
				var serialNumber = request["serialnumber"];
				if (string.IsNullOrEmpty(serialNumber))
					serialNumber = string.Empty;

				string userName = request["username"];
				if (string.IsNullOrEmpty(userName))
					return ErrorCodePacket("error_username_unspecified");

				string dateString = request["datestring"];
				if (string.IsNullOrEmpty(dateString))
					return ErrorCodePacket("error_datestring_unspecified");

				string daysString = request["days"];
				if (string.IsNullOrEmpty(daysString))
					return ErrorCodePacket("error_days_unspecified");
				int days = int.Parse(daysString);

				string hoursString = request["hours"];
				if (string.IsNullOrEmpty(hoursString))
					return ErrorCodePacket("error_hours_unspecified");
				int hours = int.Parse(hoursString);

				string path = request["flexpath"];
				if (string.IsNullOrEmpty(path))
					return ErrorCodePacket("error_flexpath_unspecified");

				borrowSync.Borrow(feature, version, serialNumber, userName, dateString,
					days, hours, path);
			}
			catch (CrutchException e)
			{
				Packet packet = new Packet();
				packet["error"] = "error_flex";
				packet["status"] = e.Status.ToString();
				packet["context"] = e.StatusContext.ToString();
				packet["errorinfomajor"] = e.ErrorInfoMajorError.ToString();
				packet["errorinfominor"] = e.ErrorInfoMinorError.ToString();
				packet["errorinfosystem"] = e.ErrorInfoSystemError.ToString();
				packet["errorinfostring"] = e.ErrorInfoString;
				return packet;
			}
			catch (System.DllNotFoundException e)
			{
				return ErrorCodePacket("error_dll_missing", e.Message);
			}
			catch (Exception e)
			{
				return ErrorCodePacket("error_unknown", e.Message);
			}

			return SuccessPacket("CommandFlexBorrow");
		}

		#endregion

		/// <summary>
		/// FlexReturn --> Return the licenses owned by this flexlicensed software
		/// </summary>
		#region CommandFlexReturn

		private static Packet CommandFlexReturn(Packet request)
		{
			try
			{
				string feature = request["feature"];
				if (string.IsNullOrEmpty(feature))
					return ErrorCodePacket("error_feature_unspecified");

				string path = request["flexpath"];
				if (string.IsNullOrEmpty(path))
					return ErrorCodePacket("error_flexpath_unspecified");

				string userName = request["username"];
				if (string.IsNullOrEmpty(userName))
					return ErrorCodePacket("error_username_unspecified");

				string version = request["version"];
				// NOTE: version and serial number are optional
				// in the sense that there are returns that don't stipulate
				// them, only the feature name. This configuration takes care
				// of that situation.
				if (string.IsNullOrEmpty(version))
					version = "";

				string serialNumber = request["serialnumber"];
				if (string.IsNullOrEmpty(serialNumber))
					serialNumber = "";

				borrowSync.Return(feature, path, version, serialNumber, userName);
			}
			catch (CrutchException e)
			{
				Packet packet = new Packet();
				packet["error"] = "error_flex";
				packet["status"] = e.Status.ToString();
				packet["context"] = e.StatusContext.ToString();
				packet["errorinfomajor"] = e.ErrorInfoMajorError.ToString();
				packet["errorinfominor"] = e.ErrorInfoMinorError.ToString();
				packet["errorinfosystem"] = e.ErrorInfoSystemError.ToString();
				packet["errorinfostring"] = e.ErrorInfoString;
				return packet;
			}
			catch (System.DllNotFoundException e)
			{
				return ErrorCodePacket("error_dll_missing", e.Message);
			}
			catch (Exception e)
			{
				return ErrorCodePacket("error_unknown", e.Message);
			}

			return SuccessPacket("CommandFlexReturn");
		}

		#endregion

		/// <summary>
		/// FlexEnumBorrow --> Enumerate all the Flex borrows for the specified user,
		/// with their start time, end time and context.
		/// </summary>
		#region CommandEnumerateFlexBorrows

		private static Packet CommandEnumerateFlexBorrows(Packet request)
		{
			try
			{
				string sid = request["sid"];
				if (string.IsNullOrEmpty(sid))
					return ErrorCodePacket("error_user_unspecified");

				Set<BorrowInfo> borrows = borrowSync.EnumerateBorrowsForUser(sid);
				if (borrows.Count == 0)
					return SuccessPacket("CommandEnumerateFlexBorrows");

				Packet packet = new Packet();
				int i = 0;
				foreach (BorrowInfo borrow in borrows)
				{
					string featureKey = string.Format("feature_{0}", i.ToString());
					string startTimeKey = string.Format("starttime_{0}", i.ToString());
					string endTimeKey = string.Format("endtime_{0}", i.ToString());
					string contextKey = string.Format("context_{0}", i.ToString());

					packet[featureKey] = borrow.FeatureName;
					packet[startTimeKey] = borrow.StartTime.ToString();
					packet[endTimeKey] = borrow.EndTime.ToString();

					String contextString = null;
					switch (borrow.Context)
					{
						case BorrowContext.Shared:
							contextString = "shared";
							break;
						case BorrowContext.User:
							contextString = "user";
							break;
						case BorrowContext.System:
							contextString = "system";
							break;
					}
					if (contextString != null)
						packet[contextKey] = contextString;

					i++;
				}

				return packet;
			}
			catch (Exception e)
			{
				return ErrorCodePacket("error_unknown", e.Message);
			}
		}

		#endregion

		/// <summary>
		/// PropagateSharedBorrow -->  Propagates the specified user's shared borrow queue
		/// ".lic" file for the specified feature into the global shared borrow queue.
		/// </summary>
		#region CommandPropagateSharedBorrow

		private static Packet CommandPropagateSharedBorrow(Packet request)
		{
			try
			{
				string sid = request["sid"];
				if (string.IsNullOrEmpty(sid))
					return ErrorCodePacket("error_user_unspecified");

				string feature = request["feature"];
				if (string.IsNullOrEmpty(feature))
					return ErrorCodePacket("error_feature_unspecified");

				borrowSync.PropagateSharedBorrow(sid, feature);
			}
			catch (Exception e)
			{
				return ErrorCodePacket("error_unknown", e.Message);
			}

			return SuccessPacket("CommandPropagateSharedBorrow");
		}

		#endregion

		/// <summary>
		/// ReturnCleanup,Return --> Removes all .lic file for the given feature from the
		/// closed session queue. 
		/// </summary>
		#region CommandReturnCleanup

		private static Packet CommandReturnCleanup(Packet request)
		{
			try
			{
				string sid = request["sid"];
				if (string.IsNullOrEmpty(sid))
					return ErrorCodePacket("error_user_unspecified");

				string feature = request["feature"];
				if (string.IsNullOrEmpty(feature))
					return ErrorCodePacket("error_feature_unspecified");

				borrowSync.ForceReturnCleanup(sid, feature);
			}
			catch (Exception e)
			{
				return ErrorCodePacket("error_unknown", e.Message);
			}

			return SuccessPacket("CommandReturnCleanup");
		}

		#endregion

		/// <summary>
		/// Routines below are the tool kit section.
		/// </summary>
		#region Utilities

		/// <summary>
		/// Return true if the specified file name ends with one of allowedExtensions.
		/// </summary>
		/// <param name="fileName">File name to check.</param>
		/// <param name="allowedExtensions">Extensions the file name may end with.</param>
		private static bool IsFileNameApproved(string fileName, params string[] allowedExtensions)
		{
			if (allowedExtensions.Length < 1)
				return false;

			var comparableFileName = fileName.ToUpperInvariant();
			foreach (var extension in allowedExtensions)
			{
				var comparableExtension = 
					extension.StartsWith(".") ? extension : ("." + extension);
				if (comparableFileName.EndsWith(comparableExtension.ToUpperInvariant())) 
					return true; 
			}

			return false;
		}

		private static bool IsRegistryKeyAllowed(string keyPath, string valueName)
		{
			// Special case #1: the "special" key with the lmgrd log value
			if (Equivalent(keyPath, "software\\flexlm license manager\\solvito activation service") && Equivalent(valueName, "lmgrd_log_file"))
				return true;

			// General case: the "SolviTo Activation" key tree
			if (Equivalent(keyPath, "software\\fenlevio software\\solvito activation"))
				return true;

			return keyPath.StartsWith("software\\fenlevio software\\solvito activation\\", StringComparison.OrdinalIgnoreCase);
		}

		private static bool IsRegistryKeyDeleteAllowed(string keyPath)
		{
			// This is the general case: the "SolviTo Activation" key tree. We don't allow deleting
			// based on the special case of the lmgrd log key, because the FlexNet config file resides
			// there.
			return keyPath.StartsWith("software\\fenlevio software\\solvito activation\\", StringComparison.OrdinalIgnoreCase);
		}

		/// <summary>
		/// Convenience routine just to use a simpler C# <see cref="System.String.Compare(string, string)" /> overload
		/// (as opposed to the simpler <see cref="System.Object.Equals(object)"/>).
		/// </summary>
		/// <param name="s1">First string to compare.</param>
		/// <param name="s2">Second string to compare.</param>
		/// <returns>True if the strings are equal, ignoring case, false otherwise.</returns>
		private static bool Equivalent(string s1, string s2)
		{
			return 0 == String.Compare(s1, s2, true);
		}

		private static string Truncate(string s, int maxLength)
		{
			return s.Substring(0, Math.Min(s.Length, maxLength));
		}

		// data error packet errorCode->keyName->keyData 
		private static Packet ErrorCodePacket(string errorCode)
		{
			tracer.Trace("error code: {0}", errorCode);
			Packet packet = new Packet();
			packet["error"] = errorCode;
			return packet;
		}

		// data error packet errorCode, ex->keyName->keyData
		private static Packet ErrorCodePacket(string errorCode, string exceptionMsg)
		{
			tracer.Trace("error code: {0}, message: {1}", errorCode, exceptionMsg);
			Packet packet = new Packet();
			packet["error"] = errorCode;
			packet["exceptionmsg"] = exceptionMsg;

			return packet;
		}

		private static Packet SuccessPacket(string command)
		{
			Packet packet = new Packet();
			packet["success"] = "";
			tracer.Trace("{0} returning success.", command);

			return packet;
		}

		#endregion
	}
}
