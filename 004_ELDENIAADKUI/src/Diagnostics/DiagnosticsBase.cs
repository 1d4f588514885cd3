/*
 * Flag enums for diagnostic severity and audience whose members take separate bits, so they
 * combine with OR: Error | Warning is 3.
 */
#region Imports

using System;
using System.Resources;
using System.Security;
using ELDENIA.ADK.UI.Registration;

#endregion // Imports

namespace ELDENIA.ADK.UI.Diagnostics
{
	#region Definitions
	[Flags]
	public enum DiagSeverity
	{
        Error = 0x00000001,
		Warning = 0x00000002,
		Info = 0x00000004,
		Audit = 0x00000008,
		/// <summary>
		/// Alias of Info, sharing its bit.
		/// </summary>
		Information = Info
	}

	[Flags]
	public enum DiagAudience
	{
		Secure = 0x00000001,
		Developer = 0x00000002,
		Engineer = 0x00000004,
		Operator = 0x00000008,
		Administrator = 0x00000010
	}

	#endregion
}
