/*
 * Reads the read port and timeout from the local machine registry once, in the static constructor,
 * and builds the service URL from them. If the key or a value is missing, the port stays "8082"
 * and the timeout stays 0.
 */
using System;
using System.Xml.XPath;
using System.Security.Principal;
using Microsoft.Win32;

namespace WelraRix.SolviTo.Diagnostics.Reader
{
	/// <summary>
	/// Summary description for MachineSettings.
	/// </summary>
	public class MachineSettings
	{
		private static String strPort;
		private static int nTimeOut;

		static MachineSettings()
		{
			strPort = "8082";
			RegistryKey RegKey = Registry.LocalMachine.OpenSubKey("Software\\WelraRix\\SolviTo Diagnostics");
			if(RegKey != null)
			{
				Object values = RegKey.GetValue("ReadPort");
				if(values != null) strPort = values.ToString();
				values = RegKey.GetValue("ReadTimeout");
				// The cast requires a DWORD value; any other type makes the type initializer
				// throw.
				if(values != null) nTimeOut = (int)values;
			}
		}

		public static String GetConnectionString(String Machine)
		{
			String strHTTP = "http";

			return String.Format("{0}://{1}:{2}/SolviToLogReader",strHTTP,Machine, strPort);
		}

		public static int TimeOut
		{
			get {return nTimeOut;}
		}

		public static int ReadPort
		{
			// The string is parsed on each call and throws if the registry value is not numeric.
			get {return Int32.Parse(strPort);}
		}

	}
}
