/*
 * Turns SDDL strings into binary security descriptors and stores them as the DCOM machine access
 * and launch restriction values under HKLM, then reads one value back as a line of text built from
 * its DACL. Tests call Set to fix a starting state and compare Get's string after the utility has
 * changed it. Set and Get share only the key path.
 */
using System;
using System.Collections.Generic;
using System.Security.AccessControl;
using Microsoft.Win32;

namespace WFCU.Tests
{
	/// <summary>The DCOM machine restrictions in the registry, written from and read back as ACE lists.</summary>
	static class Dcom
	{
		const string Key = @"SOFTWARE\Microsoft\Ole";

		public static void Set(string access, string launch)
		{
			using (RegistryKey k = Registry.LocalMachine.CreateSubKey(Key))
			{
				k.SetValue("MachineAccessRestriction", Binary(access));
				k.SetValue("MachineLaunchRestriction", Binary(launch));
			}
		}

		static byte[] Binary(string sddl)
		{
			RawSecurityDescriptor sd = new RawSecurityDescriptor(sddl);
			byte[] b = new byte[sd.BinaryLength];
			sd.GetBinaryForm(b, 0);
			return b;
		}

		public static string Get(string value)
		{
			using (RegistryKey k = Registry.LocalMachine.OpenSubKey(Key))
			{
				RawSecurityDescriptor sd = new RawSecurityDescriptor((byte[])k.GetValue(value), 0);
				List<string> aces = new List<string>();
				// Each entry prints as "A" for access-allowed or "D" for any other type, then the
				// SID string and the mask in uppercase hex, for example "A S-1-1-0 0x7". Entries
				// keep their DACL order and are joined with ", ", so the tests can also check
				// where an entry was placed.
				foreach (CommonAce ace in sd.DiscretionaryAcl)
					aces.Add((ace.AceType == AceType.AccessAllowed ? "A " : "D ") + ace.SecurityIdentifier + " 0x" + ace.AccessMask.ToString("X"));
				return string.Join(", ", aces);
			}
		}
	}
}
