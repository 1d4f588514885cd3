/*
 * Decides where the registry file lives and whether it is read as XML or encrypted. Path is
 * resolved on first use and cached in a static field. The first parameter of a RegFile
 * command-line command is used if given; otherwise the path is Registry.erc in the common
 * application data folder. Format is derived from that path's extension.
 */
using System;
using ELDENIA.ADK.UI.Commands;
using System.IO;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// Provides the location and format of the registry file.
	/// </summary>
	public class RegistryFile
	{
        private const string REGISTRY_FILE_NAME = "Registry";
        private const string REGISTRY_FILE_EXTENSION = ".erc";
        private static string m_RegistryFilePath = null;

        public static string DefaultPath
        { 
            get
            {
                // Construct the default path
                return System.IO.Path.Combine( ADKSetup.CommonApplicationDataFolder, REGISTRY_FILE_NAME + REGISTRY_FILE_EXTENSION );
            }
        }

        public static RegistryFormat DefaultFormat
        { 
            get
            { 
                return RegistryFormat.Encrypted; 
            } 
        }

		public static string Path
		{ 
            get
            { 
                // Once set, the path is never recomputed for the life of the process.
                if( m_RegistryFilePath == null )
                {
                    Command cmd = ApplicationCommands.Instance.FindCommandOnCmdLine( "RegFile" );
					if( !cmd.IsEmpty && cmd.Params.Count > 0 && cmd.Params[ 0 ].IsSpecified )
                        m_RegistryFilePath = cmd.Params[ 0 ].ParameterValue;
                    else
                        m_RegistryFilePath = DefaultPath;
                }

                return m_RegistryFilePath; 
            } 
		}

        public static RegistryFormat Format
        { 
            get 
            {
                // Extension matching ignores case: "reg.XML" gives XML and ".erc" gives Encrypted.
                // Any other or missing extension falls back to DefaultFormat, which is Encrypted.
                string ext = System.IO.Path.GetExtension( Path );

                if( ext != null && ext != string.Empty )
                    switch( ext.ToLower() )
                    {
                        case ".xml":
                            return RegistryFormat.XML;
                        case REGISTRY_FILE_EXTENSION:
                            return RegistryFormat.Encrypted;
                    }
                return DefaultFormat; 
            } 
        }
    }
}
