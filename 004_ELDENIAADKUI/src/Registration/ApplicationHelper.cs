/*
 * Preloads assemblies into the process. The package id "Application" maps to the bin folder under
 * the startup path, and any other id maps to Packages\<id>. Every .dll in that folder and in its
 * subfolders, recursively, is loaded with Assembly.LoadFrom. Each class in it is then reflected
 * over, so that its members are read in ahead of use. Any load or reflection failure is swallowed,
 * and the walk goes on.
 */
using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;

namespace ELDENIA.ADK.UI.Registration
{
	public class ApplicationHelper
	{
		#region Construction and Finalization

		public ApplicationHelper()
		{
			m_AssemblyHash = new System.Collections.Hashtable();
		}

		#endregion

		#region public members

		public void PreloadAssemblies( string packageID )
		{
			DirectoryInfo directory = null;
		
			if ( packageID == PACKAGE_ID_APPLICATION )
			{
				directory = new DirectoryInfo( Application.StartupPath + @"\" + FOLDER_BIN );
			}
			else
			{
				directory = new DirectoryInfo( Application.StartupPath + @"\" + FOLDER_PACKAGES + @"\" + packageID );
			}

			if ( directory.Exists )
			{
				LoadFolderAssemblies( directory );
			}
			else
			{
				// A missing package folder is only reported as info; nothing is loaded and no
				// exception is thrown.
				CReports.ReportInfo( "Cannot preload '" + packageID + "' package because package path '" + directory.FullName + "' doesn't exist."  );
			}
		}

		#endregion

		#region private members

		private void LoadFolderAssemblies( DirectoryInfo oFolder )
		{
			if ( oFolder != null )
			{
				foreach( FileInfo file in oFolder.GetFiles() )
				{
					// The extension is lower-cased first, so "X.DLL" is loaded just like "x.dll".
					if ( file.Extension.ToLower() == FILE_EXTENSION_ASSEMBLY )
					{
						LoadAssembly( file.FullName );
					}
				}
				foreach( DirectoryInfo dir in oFolder.GetDirectories() )
				{
					if ( dir != oFolder )
						LoadFolderAssemblies( dir );
				}
			}
		}

		private void LoadAssembly( string assemblyName )
		{
			Assembly assembly;

			try
			{
				// Files that cannot be loaded are skipped silently.
				assembly = Assembly.LoadFrom( assemblyName );
			}
			catch
			{
				return;
			}

			if ( assembly != null )
			{
				// Keyed by full file path, so loading the same file again replaces the entry.
				m_AssemblyHash[assemblyName] = assembly;

				Type[] types;

				try
				{
					// GetTypes can throw when some types fail to load; in that case the whole type
					// walk for the assembly is skipped.
					types = assembly.GetTypes();
				}
				catch
				{
					types = null;
				}

				if ( types != null )
				{
					foreach( Type type in types )
					{
						if ( type.IsClass )
						{
							// Don't need to know the return values, just wanted to pre-load
							// all the classes in the Assembly into memory.

							try
							{
								type.GetMethods();
							}
							catch {}

							try
							{
								type.GetProperties();
							}
							catch {}						
						}
					}
				}
			}		
		}

		#endregion

		#region private data

		private System.Collections.Hashtable m_AssemblyHash;

		private const string FILE_EXTENSION_ASSEMBLY = ".dll";

		private const string PACKAGE_ID_APPLICATION = "Application";

		private const string FOLDER_BIN = "bin";
		
		private const string FOLDER_PACKAGES = "Packages";

		#endregion
	}
}
