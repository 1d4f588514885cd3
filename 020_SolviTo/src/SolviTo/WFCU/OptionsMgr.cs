using System;
using System.IO;

using SolviTo.WFCU.Utility;

namespace SolviTo.WFCU
{
	/// <summary>
	/// The switches of the command line: -I file, -M listfile, -G folder, -B base folder, -F 1|2, -S, -V, -?.
	/// </summary>
	public class OptionsMgr : SwitchFactory
	{
		// The Singleton stuff
		private static OptionsMgr g_OptionsMgr;

		public OptionsMgr() : base( "IiMmGgBbFfSsVv?", string.Empty, "IiMmGgBbFf" )
		{
		}

		public static OptionsMgr GlobalInstance {
			get {
				if( g_OptionsMgr == null ) {
					g_OptionsMgr = new OptionsMgr();
				}
				return g_OptionsMgr;
			}
		}

		/// <summary>
		/// Checks the built switches against each other and their arguments; every fault is recorded, and true is
		/// returned only when there is none.
		/// </summary>
		public bool VerifySwitches()
		{
			bool bOK = true;
			EventMgr mgr = EventMgr.GlobalInstance;

			// a switch that takes an argument was given last, without one
			foreach( string sKey in new string[] { "I", "M", "G", "B", "F" } )
			{
				if( ContainsKey( sKey ) && this[sKey].ToString().Length == 0 )
				{
					mgr.RecordEvent( "ERR_OPTIONS_INVALIDARG", WFCUEventType.ERROR, "-" + sKey );
					bOK = false;
				}
			}

			// one source of control files only
			int nSources = ( ContainsKey( "I" ) ? 1 : 0 ) + ( ContainsKey( "M" ) ? 1 : 0 ) + ( ContainsKey( "G" ) ? 1 : 0 );
			if( nSources > 1 )
			{
				mgr.RecordEvent( "ERR_OPTIONS_CONFLICT", WFCUEventType.ERROR, "-I, -M, -G" );
				bOK = false;
			}

			if( ContainsKey( "B" ) && nSources == 0 )
			{
				mgr.RecordEvent( "ERR_OPTIONS_DEPSWMISSREQSW", WFCUEventType.ERROR, "-B", "-I, -M, -G" );
				bOK = false;
			}

			if( ContainsKey( "F" ) && this["F"].ToString() != "1" && this["F"].ToString() != "2" && this["F"].ToString().Length != 0 )
			{
				mgr.RecordEvent( "ERR_OPTIONS_F", WFCUEventType.ERROR, this["F"] );
				bOK = false;
			}

			if( ContainsKey( "M" ) && this["M"].ToString().Length != 0 && !File.Exists( this["M"].ToString() ) )
			{
				mgr.RecordEvent( "ERR_OPTIONS_FILE", WFCUEventType.ERROR, this["M"] );
				bOK = false;
			}

			foreach( string sKey in new string[] { "G", "B" } )
			{
				if( ContainsKey( sKey ) && this[sKey].ToString().Length != 0 && !Directory.Exists( this[sKey].ToString() ) )
				{
					mgr.RecordEvent( "ERR_OPTIONS_DIR", WFCUEventType.ERROR, this[sKey] );
					bOK = false;
				}
			}

			return bOK;
		}
	}
}
