/*
 * Walks every assembly under the application's startup folder and records what their registration
 * attributes declare into a registry document, or, on unregistration, removes the common
 * components they declare. RegisterApplication and UnregisterApplication each hand a lambda to
 * ProceedApplication, which opens the progress log and dialog, runs the lambda and reports
 * cancellation or failure. Registration makes a package pass (RegisterPackages), then a component
 * pass (IterateAssemblies feeding RegisterAssembly), removes incomplete data classes and finally
 * saves the document after backing up the old file. The dialog, the log manager and the duplicate
 * table are static and live only for one run, and the static Log* methods throw or do nothing
 * outside it. Cancellation travels through m_IsRegistering, which the loops poll.
 */
using System;
using System.IO;
using System.IO.Compression;
using System.Collections;
using System.Diagnostics;
using System.Collections.Generic;
using System.Reflection;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using Microsoft.Win32;
using ELDENIA.ADK.Utilities;
using ELDENIA.ADK.UI.Logging;
using ELDENIA.ADK.UI.Commands;
using ELDENIA.ADK.UI.Utils;

namespace ELDENIA.ADK.UI.Registration
{
	/// <summary>
	/// Provides support for application registration management purposes.
	/// </summary>
	public class RegistrationHelper
	{
		#region Constants
		/// <summary>
		/// Registry key of the development environment whose InstallDir value SetGacUtilityPath
		/// reads; gacutil.exe is then looked up relative to that folder through GACUTIL_REL_PATH.
		/// </summary>
		private const string REG_STUDIO_PATH = @"Software\Microsoft\VisualStudio\8.0";
		private const string REG_INSTALL_PATH = "InstallDir";
		private const string GACUTIL_REL_PATH = @"\SDK\v2.0\bin\gacutil.exe";
		private const string FILE_EXTENSION_ASSEMBLY = ".dll";
		/// <summary>
		/// Replaces the registry file's extension when UpdateRegistry makes its backup copy.
		/// </summary>
		private const string REGISTRY_FILE_BACKUP_EXTENSION = ".old";
		/// <summary>
		/// Exit codes set through Environment.ExitCode: 1 when the user cancels at the report
		/// dialog or refuses to overwrite a read-only registry, 2 when registration goes on despite
		/// reported errors, 3 when the startup folder is missing or the registry cannot be made
		/// writable or saved.
		/// </summary>
		private const int APPLICATION_EXIT_CODE_REGISTRATION_ABORTED = 1;
		private const int APPLICATION_EXIT_CODE_REGISTRATION_WITH_ERRORS = 2;
		private const int APPLICATION_EXIT_CODE_UNEXPECTED_ERROR = 3;
		private const string REGISTRATION_UTILITY_COM = "regsvr32.exe";
		/// <summary>
		/// Progress units per segment. ProgressMax is (2 + folder segments) * 10; registration
		/// spends one segment on packages, one per counted folder and one after data-class
		/// verification.
		/// </summary>
		private const int PROGRESS_SEGMENT_INCREMENT = 10;
		/// <summary>
		/// Folders deeper than this level share the progress segment of their ancestor at this
		/// level, both in GetProgressSegmentsByFoldersCount and in IterateAssemblies.
		/// </summary>
		private const int PROGRESS_MAXIMUM_NESTING_FOLDER_LEVEL = 2;
		/// <summary>
		/// File-name prefixes of interop assemblies; duplicate copies of such files that carry no
		/// package attribute are skipped without a report.
		/// </summary>
		private const string PREFIX_INTEROP = "Interop";
		private const string PREFIX_AXINTEROP = "AxInterop";
		#endregion

		#region Members
		/// <summary>
		/// Registry document that attributes are verified against and registered into; built by
		/// InitRegistry and replaced by an empty one at the start of the registration action.
		/// </summary>
		private Registry m_Registry = null;
		/// <summary>
		/// Static so the static Log* methods can reach the dialog; set only while
		/// ProceedApplication runs and reset to null in its finally block.
		/// </summary>
		private static RegistrationDialog m_RegistrationDialog = null;
		/// <summary>
		/// Null unless progress logging was requested, in which case LogProgressMessage writes to
		/// it; also reset in ProceedApplication's finally block.
		/// </summary>
		private static FileLogManager m_ProgressLogManager = null;
		/// <summary>
		/// Duplicate-detection table for the component pass, mapping a key to the path or paths
		/// already seen. Keys are either a name built from an assembly's display name (no package
		/// attribute) or 'packageID:lowercasename'. It exists only around the IterateAssemblies
		/// call in RegisterApplication, and RegisterAssembly depends on that window.
		/// </summary>
		private static Hashtable m_RegisteredAssemblies = null;
		private string m_RegistryPath = null;
		private string m_GacUtilityPath = null;
		/// <summary>
		/// True when InitRegistry had to start an empty document because the file was missing or
		/// failed to load.
		/// </summary>
		private bool m_NewRegistryDocumentInitialized = false;
		private RegistryFormat m_format;
		/// <summary>
		/// Cleared by the dialog's Cancelled event; each loop checks it and throws
		/// RegistrationTerminationException to unwind to ProceedApplication.
		/// </summary>
		private bool m_IsRegistering = false;
		#endregion

		#region Ctors and Dtors
		public RegistrationHelper()
		{
		}
		#endregion

		#region Methods
		/// <summary>
		/// Resets the cached gacutil path and loads the registry file at RegistryFile.Path in the
		/// given format. A missing or unloadable file falls back to an empty document with the flag
		/// set, so later steps always have a document to work on.
		/// </summary>
		protected void InitRegistry(RegistryFormat format)
		{
			m_GacUtilityPath = null;
			m_format = format;

			m_RegistryPath = RegistryFile.Path;
			FileInfo registryFileInfo = new FileInfo(m_RegistryPath);
			if (registryFileInfo.Exists)
			{
				// Any load failure, such as a malformed file, is swallowed here; the existing file
				// can still be backed up and overwritten later by UpdateRegistry.
				try
				{
					m_Registry = new XDocRegistry(m_RegistryPath, format);
				}
				catch
				{
					// Initialize registry storage
					m_Registry = new XDocRegistry(null, m_format);
					m_NewRegistryDocumentInitialized = true;
				}
			}
			else
			{
				// Initialize registry storage
				m_Registry = new XDocRegistry(null, m_format);
				m_NewRegistryDocumentInitialized = true;
			}
		}

		/// <summary>
		/// Builds a fresh registry from all assemblies under the startup folder and saves it. The
		/// two flags choose whether developer- and tester-targeted common components are
		/// registered; logProgress writes registration.log in the common application data folder.
		/// </summary>
		public void RegisterApplication(RegistryFormat format, bool registerCommonComponentsForDevelopers, bool registerCommonComponentsForTesters, bool logProgress)
		{
			InitRegistry(format);
			ProceedApplication(registerCommonComponentsForDevelopers, registerCommonComponentsForTesters, logProgress, new Action<DirectoryInfo, bool, bool, bool>(
				(oRootDir, rccfd, rccft, log) =>
			{
				//new registry
				if(!m_NewRegistryDocumentInitialized)
				{ 
					// A document loaded from an existing file by InitRegistry is discarded here,
					// so entries are rebuilt from the attributes rather than merged into the old
					// content.
					m_Registry = new XDocRegistry(null, m_format);
				}
				//examine all registration informations in assemblies, packages
				m_RegistrationDialog.StatusLabel = "Registering packages";
				// Packages get their own pass over the whole tree before any component, so every
				// member attribute is verified against a registry that already holds all packages.
				RegisterPackages(oRootDir,logProgress);
				m_RegistrationDialog.IncrementProgress(PROGRESS_SEGMENT_INCREMENT);

				//examine all registration informations in assemblies, all entities
				m_RegisteredAssemblies = new Hashtable();
				IterateAssemblies(oRootDir,
					registerCommonComponentsForDevelopers,
					registerCommonComponentsForTesters,
					logProgress,
					0, 
					new Action<string,bool,bool,bool>(
							(assemblyPath, _rccfd, _rccft, _log) => 
							{
								RegisterAssembly(
									assemblyPath, 
									_rccfd,
									_rccft,
									_log);
							}
					)
					);
				m_RegisteredAssemblies.Clear();
				m_RegisteredAssemblies = null;

				// Runs after every component is registered, so only data classes still lacking a
				// business class at the very end are removed.
				VerifyDataClasses();		
				m_RegistrationDialog.IncrementProgress(PROGRESS_SEGMENT_INCREMENT);
				// Checked once more because a cancel can arrive after the last folder's own check.
				if (!m_IsRegistering)
				{
					throw (new RegistrationTerminationException());
				}

				//report erors and get options
				m_RegistrationDialog.Done();

				// update registry file
				UpdateRegistry(logProgress);
				// Reached whenever UpdateRegistry returns, including after an abort or a failed
				// save, since those paths set Environment.ExitCode and return instead of throwing.
				if (logProgress)
				{
					LogProgressMessage("Registration was finished");
				}
			}));
		}

		/// <summary>
		/// Deletes both application data folders and unregisters each qualifying common component
		/// declared by assemblies under the startup folder. The registry document is neither loaded
		/// nor changed, and no progress log is written because ProceedApplication is given false.
		/// </summary>
		public void UnregisterApplication(bool registerCommonComponentsForDevelopers, bool registerCommonComponentsForTesters)
		{
			ProceedApplication(registerCommonComponentsForDevelopers, registerCommonComponentsForTesters, false, new Action<DirectoryInfo, bool, bool, bool>(
				(oRootDir, rccfd, rccft, log) =>
			{
				m_RegistrationDialog.StatusLabel = "Deleting contents of common ApplicationData folder";
				// Both folders must exist: Directory.Delete throws DirectoryNotFoundException
				// otherwise, which ends the run through ProceedApplication's general handler
				// before any component is touched.
				Directory.Delete(ADKSetup.CommonApplicationDataFolder, true);
				m_RegistrationDialog.IncrementProgress(PROGRESS_SEGMENT_INCREMENT);
				m_RegistrationDialog.StatusLabel = "Deleting contents of user ApplicationData folder";
				Directory.Delete(ADKSetup.ApplicationDataFolder, true);
				m_RegistrationDialog.IncrementProgress(PROGRESS_SEGMENT_INCREMENT);
				IterateAssemblies(oRootDir, rccfd, rccft, log, 0, new Action<string, bool, bool, bool>((assemblyPath, _rccfd, _rccft, _log) =>
				{
					// The package ID found here only labels error messages; unlike registration,
					// nothing is verified against a registry.
					string packageID = string.Empty;
					Assembly assembly;
					try
					{
						// Files that fail to load as assemblies are skipped without a message.
						assembly = Assembly.LoadFrom(assemblyPath);
					}
					catch
					{
						return;
					}

					if (assembly != null)
					{
						object[] attrs = null;
						try
						{
							attrs = assembly.GetCustomAttributes(typeof(PackageMembershipAttribute), false);
						}
						catch
						{
							return;
						}
						if (attrs.Length > 0)
						{
							PackageMembershipAttribute attr = (PackageMembershipAttribute)attrs[0];
							// An empty PackageID is turned into null, as in RegisterAssembly.
							packageID = attr.PackageID != "" ? attr.PackageID : null;
						}
						else
						{
							try
							{
								attrs = assembly.GetCustomAttributes(typeof(PackageAttribute), false);
							}
							catch
							{
								return;
							}
							if (attrs.Length > 0)
							{
								PackageAttribute attr = (PackageAttribute)attrs[0];
								packageID = attr.PackageID != "" ? attr.PackageID : null;
							}
						}
						// Unlike the lookups above, this call has no try/catch of its own, so an
						// exception here propagates through IterateAssemblies and ends the run in
						// ProceedApplication.
						attrs = assembly.GetCustomAttributes(typeof(CommonComponentAttribute), false);
						if (attrs != null && attrs.Length > 0)
						{
							ProcessStartInfo startInfo = null;
							foreach (CommonComponentAttribute commonComponentAttr in attrs)
							{
								// Since && binds tighter than ||, a component passes when it
								// targets Developer and developers were requested, when it targets
								// Tester and testers were requested, or when it targets User
								// regardless of both flags.
								if ((registerCommonComponentsForDevelopers && commonComponentAttr.TargetUserGroup == TargetCommonComponentUserGroup.Developer) ||
									(registerCommonComponentsForTesters && commonComponentAttr.TargetUserGroup == TargetCommonComponentUserGroup.Tester || commonComponentAttr.TargetUserGroup == TargetCommonComponentUserGroup.User))
								{
									// Component file names are resolved relative to the folder of
									// the assembly that declares them.
									FileInfo fileInfo = new FileInfo(Path.GetDirectoryName(assembly.Location) + "\\" + commonComponentAttr.FileName);
									if (!fileInfo.Exists)
									{
										LogErrorMessage(packageID, assembly.Location, "Common component '" + fileInfo.FullName + "' cannot be found.");
										// A missing file ends processing of this whole assembly,
										// not just of this component.
										return;
									}
									try
									{
										// Type is compared for exact equality, so combined flags
										// need their own branches: COM runs regsvr32 /s /u,
										// SharedAssembly runs gacutil /silent /u,
										// SharedAssembly|COM does both the gacutil removal and the
										// RegistrationServices unregistration, Assembly|COM only
										// the latter, and any other value falls to a custom tool
										// if one is set.
										if (commonComponentAttr.Type == CommonComponentType.COM)
										{
											startInfo = new ProcessStartInfo(REGISTRATION_UTILITY_COM, "/s /u \"" + fileInfo.FullName + "\"");
										}
										else if (commonComponentAttr.Type == CommonComponentType.SharedAssembly)
										{
											startInfo = new ProcessStartInfo(GacPath, "/silent /u \"" + fileInfo.FullName + "\"");
										}
										else if (commonComponentAttr.Type == (CommonComponentType.SharedAssembly | CommonComponentType.COM))
										{
											startInfo = new ProcessStartInfo(GacPath, "/silent /u \"" + fileInfo.FullName + "\"");
											UnregisterAssemblyForCOM(fileInfo.FullName);
										}
										else if (commonComponentAttr.Type == (CommonComponentType.Assembly | CommonComponentType.COM))
										{
											UnregisterAssemblyForCOM(fileInfo.FullName);
											continue;
										}
										else if (commonComponentAttr.CustomRegisterTool != null)
										{
											commonComponentAttr.CustomRegisterTool.UnregisterComponent(commonComponentAttr.FileName);
											continue;
										}
										// The window is hidden and stderr is redirected so
										// failures can be logged; the process is waited on
										// synchronously before its output is read.
										startInfo.WindowStyle = ProcessWindowStyle.Hidden;
										startInfo.UseShellExecute = false;
										startInfo.RedirectStandardError = true;
										Process process = new Process();
										process.StartInfo = startInfo;
										process.Start();
										process.WaitForExit();
										string erorStream = process.StandardError.ReadToEnd();
										// Non-empty stderr takes precedence; the exit code is only
										// reported when stderr is empty. Example: exit code 1 with
										// no stderr output logs 'Exit Code=1'.
										if (erorStream != null && erorStream != "")
										{
											LogErrorMessage(packageID, assembly.Location, "Unregistration of common component '" + fileInfo.FullName + "' required by failed.", erorStream);
										}
										else if (process.ExitCode != 0)
										{
											LogErrorMessage(packageID, assembly.Location, "Unregistration of common component '" + fileInfo.FullName + "' required by failed.", "Exit Code=" + process.ExitCode.ToString());
										}
									}
									catch (Exception exception)
									{
										// GacPath throwing because gacutil is not found, or COM
										// unregistration failing, lands here and is logged per
										// component instead of ending the run.
										LogError(packageID, assembly.Location, "Unregistration of common component '" + fileInfo.FullName + "' failed.", exception);
									}
								}
							}
						}
					}
				}));
				m_RegistrationDialog.IncrementProgress(PROGRESS_SEGMENT_INCREMENT);
				// Final check catches a cancel that arrived after the last folder's own check.
				if (!m_IsRegistering)
				{
					throw (new RegistrationTerminationException());
				}

				//report erors and get options
				m_RegistrationDialog.Done();

				if (log)
				{
					LogProgressMessage("Unregistration was finished");
				}

			}));
		}

		/// <summary>
		/// Runs one registration or unregistration action with shared setup and teardown; the
		/// action gets the startup folder and the flags passed through. Cancellation and errors
		/// from the action are reported to the user here instead of propagating, and the static
		/// dialog and log fields are cleared in finally, so the Log* methods throw or do nothing
		/// once this returns.
		/// </summary>
		protected void ProceedApplication(bool registerCommonComponentsForDevelopers, bool registerCommonComponentsForTesters, bool logProgress, Action<DirectoryInfo, bool, bool, bool> applicationAction)
		{
			//application folder
			DirectoryInfo oRootDir = new DirectoryInfo(Application.StartupPath);
			// If the startup folder is missing nothing runs; the user is told and exit code 3 is
			// set.
			if (oRootDir.Exists)
			{
				m_IsRegistering = true;
				bool createdRegistrationDialog = false;
				try
				{
					// Log registration run time report
					if (logProgress)
					{
						// A log left from a previous run is deleted; a failed delete is ignored
						// and the manager is created on the same path.
						String oLogFilePath = Path.Combine(ADKSetup.CommonApplicationDataFolder, "registration.log");
						if (File.Exists(oLogFilePath))
						{
							try
							{
								File.Delete(oLogFilePath);
							}
							catch
							{
							}
						}
						m_ProgressLogManager = new FileLogManager(oLogFilePath);
						LogProgressMessage("Registration started at " + DateTime.Now.TimeOfDay.ToString());
					}

					// Registration progress dialog
					m_RegistrationDialog = new RegistrationDialog();
					// Tracked so finally unsubscribes only from a dialog created by this run; if
					// log setup throws first, the static field still holds null, either its
					// initial value or the one left by an earlier run's finally.
					createdRegistrationDialog = true;
					m_RegistrationDialog.Cancelled += new System.EventHandler(RegistrationDialog_Cancelled);
					m_RegistrationDialog.Text = GeneralProperties.Instance.ProductName;
					m_RegistrationDialog.ProgressMin = 0;
					// Example: a startup folder with subfolders A (holding A1 and A2) and B (no
					// subfolders) gives 2 + (1 + 1 + 1) = 5 segments, so ProgressMax is 50; the
					// two extra segments cover the package pass and the data-class step.
					m_RegistrationDialog.ProgressMax = (2 + GetProgressSegmentsByFoldersCount(oRootDir, PROGRESS_MAXIMUM_NESTING_FOLDER_LEVEL, 0)) * PROGRESS_SEGMENT_INCREMENT;
					// An empty Silent command shows the dialog; otherwise the dialog runs in
					// silent mode without being shown.
					if(ApplicationCommands.Silent.IsEmpty)
					{ 
						m_RegistrationDialog.Show();
						m_RegistrationDialog.Refresh();
					}
					else
					{
						m_RegistrationDialog.SilentMode = true;
					}

					// Proceed application via provided action
					applicationAction(oRootDir, registerCommonComponentsForDevelopers, registerCommonComponentsForTesters, logProgress);
				}
				catch (RegistrationTerminationException)
				{
					// Cancellation is treated as an expected outcome and reported as information
					// rather than as an error; the exit code is not changed here.
					if (logProgress)
					{
						LogProgressMessage("Registration was interrupted by user");
					}
					CReports.ReportInfo("Registration of " + GeneralProperties.Instance.ProductName + " components was cancelled.", MessageBoxButtons.OK, MessageBoxIcon.Information);
				}
				catch (Exception exp)
				{
					if (logProgress)
					{
						LogProgressMessage("Registration run-time error occured:" + exp.ToString());
					}
					// Any other exception from the action, including ones from folder deletion or
					// attribute lookups without their own handler, is shown to the user and ends
					// the run.
					CReports.ReportError(exp);
				}
				finally
				{
					// Clearing the flag and the statics keeps a finished dialog from receiving log
					// items after the run.
					m_IsRegistering = false;
					if (createdRegistrationDialog)
					{
						m_RegistrationDialog.Cancelled -= new System.EventHandler(RegistrationDialog_Cancelled);
					}
					m_RegistrationDialog = null;
					m_ProgressLogManager = null;
				}
			}
			else
			{
				// Report the error
				CReports.ReportInfo("Application registration failed due to invalid application path '" + Application.StartupPath + "'.", MessageBoxButtons.OK, MessageBoxIcon.Error);
				Environment.ExitCode = APPLICATION_EXIT_CODE_UNEXPECTED_ERROR;
			}
		}

		/// <summary>
		/// Recursively passes every file with a .dll extension (compared case-insensitively) under
		/// oFolder to assemblyAction, files of a folder before its subfolders, while advancing the
		/// progress bar. Only folders that own a segment spend progress, matching how
		/// GetProgressSegmentsByFoldersCount sized the bar.
		/// </summary>
		protected void IterateAssemblies(DirectoryInfo oFolder, bool registerCommonComponentsForDevelopers, bool registerCommonComponentsForTesters, bool logProgress, int folderNestingLevel, Action<string, bool, bool, bool> assemblyAction)
		{
			// A folder owns a segment when it sits at level 2, or above that level with no
			// subfolders; deeper folders report nothing because their level-2 ancestor owns the
			// segment.
			bool progress = folderNestingLevel == PROGRESS_MAXIMUM_NESTING_FOLDER_LEVEL || ((folderNestingLevel < PROGRESS_MAXIMUM_NESTING_FOLDER_LEVEL) && oFolder.GetDirectories().Length == 0);
			//Files
			FileInfo[] fileInfoArray = oFolder.GetFiles();
			int fileInfoCount = fileInfoArray.Length;
			if (progress)
			{
				m_RegistrationDialog.StatusLabel = "Proceeding " + oFolder.Name + " folder..";
			}
			if (fileInfoCount > 0)
			{
				int remainder = PROGRESS_SEGMENT_INCREMENT;
				// Each file gets an even share of one segment, rounded to the nearest integer with
				// halves going to the even number. Example: 3 files get 3 each and the leftover 1
				// is added after the loop; 25 files get 0 each and the whole 10 is added at the
				// end; 6 files get 2 each, leaving a remainder of -2 that is not added.
				int fileProgressShare = Convert.ToInt32((float)PROGRESS_SEGMENT_INCREMENT / (float)fileInfoCount);
				foreach (FileInfo fileInfo in fileInfoArray)
				{
					if (fileInfo.Extension.ToLower() == FILE_EXTENSION_ASSEMBLY)
					{
						assemblyAction(fileInfo.FullName, registerCommonComponentsForDevelopers, registerCommonComponentsForTesters, logProgress);
					}
					if (progress)
					{
						m_RegistrationDialog.IncrementProgress(fileProgressShare);
						remainder -= fileProgressShare;
					}
					// Checked after every file, so a cancel takes effect between assemblies rather
					// than in the middle of one.
					if (!m_IsRegistering)
					{
						throw (new RegistrationTerminationException());
					}
				}
				if (progress && remainder > 0)
				{
					m_RegistrationDialog.IncrementProgress(remainder);
				}
			}
			else
			{
				// An owning folder with no files still spends its whole segment so the total stays
				// aligned with ProgressMax.
				if (progress)
				{
					m_RegistrationDialog.IncrementProgress(PROGRESS_SEGMENT_INCREMENT);
				}
			}
			//Directory
			foreach (DirectoryInfo folderInfo in oFolder.GetDirectories())
			{
				if (folderInfo != oFolder)
				{
					IterateAssemblies(folderInfo, registerCommonComponentsForDevelopers, registerCommonComponentsForTesters, logProgress, folderNestingLevel + 1, assemblyAction);
				}
				if (!m_IsRegistering)
				{
					throw (new RegistrationTerminationException());
				}
			}
		}

		/// <summary>
		/// Collects every PackageAttribute and PackageDependencyAttribute in the tree, grouped by
		/// package ID, then registers them. A package ID declared by more than one assembly is
		/// reported as ambiguous and none of its declarations is registered; a single declaration
		/// is registered when Verify accepts it.
		/// </summary>
		private void RegisterPackages(DirectoryInfo folder, bool logProgress)
		{
			Hashtable packageAttributes = new Hashtable();
			Hashtable packageDependencies = new Hashtable();
			RegisterPackageFolder(folder, packageAttributes, packageDependencies, logProgress);

			foreach (string packageID in packageAttributes.Keys)
			{
				PackageAttributeInfo[] attributeInfoArray = (PackageAttributeInfo[])packageAttributes[packageID];
				string packageAssemblies;
				if (attributeInfoArray.Length > 1)
				{
					packageAssemblies = "";
					foreach (PackageAttributeInfo attributeInfo in attributeInfoArray)
					{
						// Builds a comma-separated list of relative paths for the message, for
						// example 'Bin\A.dll','Bin\B.dll'.
						packageAssemblies += (packageAssemblies != "" ? "," : "") + "'" + GetRelativeApplicationPath(attributeInfo.AssemblyLocation) + "'";
					}
					m_RegistrationDialog.LogErrorMessage(packageID, "Ambiguous package registration by multiple assemblies", packageAssemblies, null);
				}
				else if (attributeInfoArray.Length == 1)
				{
					PackageAttributeInfo attributeInfo = attributeInfoArray[0];
					PackageAttribute attribute = attributeInfo.Attribute;
					// An empty PackageID is passed on as null.
					string attributePackageID = attribute.PackageID != "" ? attribute.PackageID : null;
					if (((IRegisterable)attribute).Verify(m_Registry, attributePackageID, AttributeTargets.Assembly, attributeInfo.Assembly))
					{
						((IRegisterable)attribute).Register(m_Registry, attributePackageID, null, AttributeTargets.Assembly, attributeInfo.Assembly);
					}
				}
				if(!m_IsRegistering)
				{
					throw (new RegistrationTerminationException());
				}
			}
			foreach (string packageID in packageDependencies.Keys)
			{
				PackageDependencyAttributeInfo[] attributeInfoArray = (PackageDependencyAttributeInfo[])packageDependencies[packageID];
				foreach (PackageDependencyAttributeInfo attributeInfo in attributeInfoArray)
				{
					// Dependencies that fail verification are actively unregistered rather than
					// just skipped.
					if (((IRegisterable)attributeInfo.Attribute).Verify(m_Registry, packageID, AttributeTargets.Assembly, attributeInfo.Assembly))
					{
						((IRegisterable)attributeInfo.Attribute).Register(m_Registry, packageID, null, AttributeTargets.Assembly, attributeInfo.Assembly);
					}
					else
					{
						((IRegisterable)attributeInfo.Attribute).Unregister(m_Registry, packageID, null, AttributeTargets.Assembly, attributeInfo.Assembly);
					}
				}
				if (!m_IsRegistering)
				{
					throw (new RegistrationTerminationException());
				}
			}
			packageAttributes.Clear();
			packageDependencies.Clear();
		}

		/// <summary>
		/// Recursively feeds every .dll file below folder to RegisterPackageAssembly, filling the
		/// two tables shared by the whole walk; unlike IterateAssemblies it neither reports
		/// progress nor checks for cancellation.
		/// </summary>
		private void RegisterPackageFolder(DirectoryInfo folder, Hashtable packageAttributes, Hashtable packageDependencies, bool logProgress)
		{
			//Files
			foreach (FileInfo fileInfo in folder.GetFiles())
			{
				if (fileInfo.Extension.ToLower() == FILE_EXTENSION_ASSEMBLY)
				{
					RegisterPackageAssembly(fileInfo.FullName, packageAttributes, packageDependencies, logProgress);
				}
			}
			//Directory
			foreach (DirectoryInfo folderInfo in folder.GetDirectories())
			{
				if (folderInfo != folder)
				{
					RegisterPackageFolder(folderInfo, packageAttributes, packageDependencies, logProgress);
				}
			}
		}

		/// <summary>
		/// Adds an assembly's PackageAttribute and its dependency declarations to the two tables,
		/// keyed by package ID. Only the first PackageAttribute is used, and each table value is an
		/// array that grows by one per declaration.
		/// </summary>
		private void RegisterPackageAssembly(string assemblyPath, Hashtable packageAttributes, Hashtable packageDependencies, bool logProgress)
		{
			Assembly oAssembly = null;
			string packageID = null;
			try
			{
				if (logProgress)
				{
					LogProgressMessage(String.Format("Package registration of assembly \"{0}\" started...", assemblyPath));
				}
				oAssembly = Assembly.LoadFrom(assemblyPath);
			}
			catch
			{
				// Load failures skip the file silently; the started message already written to the
				// log is the only trace.
				return;
			}
			if (oAssembly != null)
			{
				object[] currentAssemblyPackageAttributes = null;
				try
				{
					currentAssemblyPackageAttributes = oAssembly.GetCustomAttributes(typeof(PackageAttribute), true);
				}
				catch
				{
					LogErrorMessage(null, oAssembly.Location, "Registration of " + oAssembly.Location + " assembly failed unable to load assembly level registration attributes");
					return;
				}
				if (currentAssemblyPackageAttributes.Length > 0)
				{
					PackageAttribute oPackageAttribute = (PackageAttribute)currentAssemblyPackageAttributes[0];
					packageID = oPackageAttribute.PackageID;
					PackageAttributeInfo packageAttributeInfo = new PackageAttributeInfo(oPackageAttribute, oAssembly);
					// Arrays grow by copying: an existing single entry becomes a two-element array
					// with the new info last, which is how RegisterPackages later detects the
					// ambiguity.
					if (packageAttributes.ContainsKey(packageID))
					{
						PackageAttributeInfo[] attributeInfoArray = (PackageAttributeInfo[])packageAttributes[packageID];
						PackageAttributeInfo[] newInfoArray = (PackageAttributeInfo[])Array.CreateInstance(typeof(PackageAttributeInfo), attributeInfoArray.Length + 1);
						attributeInfoArray.CopyTo(newInfoArray, 0);
						newInfoArray.SetValue(packageAttributeInfo, newInfoArray.Length - 1);
						packageAttributes[packageID] = newInfoArray;
					}
					else
					{
						packageAttributes.Add(packageID, new PackageAttributeInfo[] { packageAttributeInfo });
					}
				}
				//package dependencies
				try
				{
					currentAssemblyPackageAttributes = oAssembly.GetCustomAttributes(typeof(PackageDependencyAttribute), true);
				}
				catch
				{
					return;
				}
				if (currentAssemblyPackageAttributes.Length > 0)
				{
					// Dependencies need an owning package: the PackageAttribute ID found above,
					// else the first PackageMembershipAttribute; without either they are dropped
					// without a message.
					if (packageID == null)
					{
						object[] attrs = null;
						try
						{
							attrs = oAssembly.GetCustomAttributes(typeof(PackageMembershipAttribute), true);
						}
						catch
						{
							return;
						}
						if (attrs.Length > 0)
						{
							PackageMembershipAttribute attr = (PackageMembershipAttribute)attrs[0];
							packageID = attr.PackageID;
						}
					}
					if (packageID != null)
					{
						//updating package dependencies
						foreach (PackageDependencyAttribute oPackageDependencyAttribute in currentAssemblyPackageAttributes)
						{
							PackageDependencyAttributeInfo dependencyInfo = new PackageDependencyAttributeInfo(oPackageDependencyAttribute, oAssembly);
							if (packageDependencies.ContainsKey(packageID))
							{
								PackageDependencyAttributeInfo[] attributeInfoArray = (PackageDependencyAttributeInfo[])packageDependencies[packageID];
								PackageDependencyAttributeInfo[] newInfoArray = (PackageDependencyAttributeInfo[])Array.CreateInstance(typeof(PackageDependencyAttributeInfo), attributeInfoArray.Length + 1);
								attributeInfoArray.CopyTo(newInfoArray, 0);
								newInfoArray.SetValue(dependencyInfo, newInfoArray.Length - 1);
								packageDependencies[packageID] = newInfoArray;
							}
							else
							{
								packageDependencies.Add(packageID, new PackageDependencyAttributeInfo[] { dependencyInfo });
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Registers everything one assembly declares: assembly-level IRegisterable attributes, its
		/// qualifying common components, and IRegisterable attributes on classes and on their
		/// public methods and properties. The package ID comes from PackageMembershipAttribute or,
		/// failing that, PackageAttribute, and every registerable attribute needs one. Uses
		/// m_RegisteredAssemblies to skip duplicates, so it only works inside RegisterApplication's
		/// component pass.
		/// </summary>
		protected void RegisterAssembly(string assemblyPath, bool registerCommonComponentsForDevelopers, bool registerCommonComponentsForTesters, bool logProgress)
		{
			Assembly oAssembly = null;
			string packageID = null;
			string packageRevision = null;
			try
			{
				if (logProgress)
				{
					LogProgressMessage(String.Format("Components registration of assembly \"{0}\" started...", assemblyPath));
				}
				oAssembly = Assembly.LoadFrom(assemblyPath);
			}
			catch
			{
				return;
			}
			if (oAssembly != null)
			{
				object[] currentAssemblyPackageAttributes = null;
				//package attribute
				if (logProgress)
				{
					LogProgressMessage("Locating package membership attributes...");
				}
				try
				{
					currentAssemblyPackageAttributes = oAssembly.GetCustomAttributes(typeof(PackageMembershipAttribute), false);
				}
				catch
				{
					return;
				}
				if (currentAssemblyPackageAttributes.Length > 0)
				{
					PackageMembershipAttribute oPackageMembershipAttribute = (PackageMembershipAttribute)currentAssemblyPackageAttributes[0];
					packageID = oPackageMembershipAttribute.PackageID != "" ? oPackageMembershipAttribute.PackageID : null;
					packageRevision = oPackageMembershipAttribute.ComponentRevision.ToString();
					//verification
					if (!((IRegisterable)oPackageMembershipAttribute).Verify(m_Registry, packageID, AttributeTargets.Assembly, oAssembly))
					{
						return;
					}
				}
				else
				{
					try
					{
						currentAssemblyPackageAttributes = oAssembly.GetCustomAttributes(typeof(PackageAttribute), false);
					}
					catch
					{
						return;
					}
					if (currentAssemblyPackageAttributes.Length > 0)
					{
						PackageAttribute packageAttribute = (PackageAttribute)currentAssemblyPackageAttributes[0];
						packageID = packageAttribute.PackageID != "" ? packageAttribute.PackageID : null;
						packageRevision = packageAttribute.ComponentRevision.ToString();
					}
					else
					{
						// Assemblies with no package attribute are only checked for duplicates
						// here, keyed by a name built from the display name, and then go on with a
						// null package ID, so among the later steps only common components can
						// succeed for them.
						string assemblyName = oAssembly.GetName().FullName;
						int indexOf = assemblyName.IndexOf(",", 0, 2);
						if (indexOf > -1)
						{
							assemblyName = oAssembly.GetName().Name + assemblyName.Substring(indexOf);
						}
						if (m_RegisteredAssemblies.ContainsKey(assemblyName))
						{
							//backward compatibility
							string fileName = Path.GetFileNameWithoutExtension(assemblyPath);
							// Repeated Interop or AxInterop files are skipped silently; other
							// duplicates are reported and their path is appended to the stored
							// entry so later reports list every location.
							if (!fileName.StartsWith(PREFIX_INTEROP, true, null) && !fileName.StartsWith(PREFIX_AXINTEROP, true, null))
							{
								LogErrorMessage(packageID, oAssembly.Location, "Duplicate assembly occurance was detected at following locations: " + m_RegisteredAssemblies[assemblyName] + ", " + oAssembly.Location + ". This assembly doesn't contain any attribute marking about its package membership but it may negatively influent correct functionality of the application.");
								m_RegisteredAssemblies[assemblyName] += ", " + assemblyPath;
							}
							return;
						}
						m_RegisteredAssemblies.Add(assemblyName, assemblyPath);
					}
				}
				//assembly duplication check
				if (packageID != null && packageID != "")
				{
					// Example: assembly Foo in package Core gives the key 'Core:foo', so a second
					// Foo.dll in Core is reported and skipped, while a Foo in another package is
					// accepted.
					string assemblyKey = packageID + ":" + oAssembly.GetName().Name.ToLower();
					if (m_RegisteredAssemblies.ContainsKey(assemblyKey))
					{
						LogErrorMessage(packageID, oAssembly.Location, "Registration of assembly failed because it's duplicate with another registered assembly (" + m_RegisteredAssemblies[assemblyKey] + ") from the same package.");
						return;
					}
					m_RegisteredAssemblies.Add(assemblyKey, assemblyPath);
				}
				//assembly atributes
				if (logProgress)
				{
					LogProgressMessage("Registration of assembly level attributes started...");
				}
				currentAssemblyPackageAttributes = oAssembly.GetCustomAttributes(typeof(IRegisterable), false);
				// Any assembly-level registerable attribute without a package ID aborts the whole
				// assembly, including its common components and classes.
				if (currentAssemblyPackageAttributes.Length > 0 && packageID == null)
				{
					LogErrorMessage(packageID, oAssembly.Location, "Registration of " + GetRelativeApplicationPath(oAssembly.Location) + " assembly failed because it doesn't contain information about related package.");
					return;
				}
				foreach (IRegisterable oRegisterable in currentAssemblyPackageAttributes)
				{
					// The three package attribute types are handled by RegisterPackages or only
					// supply the ID, so they are excluded here.
					if (!oRegisterable.GetType().Equals(typeof(PackageDependencyAttribute)) &&
						!oRegisterable.GetType().Equals(typeof(PackageMembershipAttribute)) &&
						!oRegisterable.GetType().Equals(typeof(PackageAttribute)) &&
						oRegisterable.Verify(m_Registry, packageID, AttributeTargets.Assembly, oAssembly))
					{
						oRegisterable.Register(m_Registry, packageID, packageRevision, AttributeTargets.Assembly, oAssembly);
					}
				}
				//common components
				if (logProgress)
				{
					LogProgressMessage("Registration of common components started...");
				}
				currentAssemblyPackageAttributes = oAssembly.GetCustomAttributes(typeof(CommonComponentAttribute), false);
				if (currentAssemblyPackageAttributes != null && currentAssemblyPackageAttributes.Length > 0)
				{
					ProcessStartInfo startInfo = null;
					foreach (CommonComponentAttribute commonComponentAttr in currentAssemblyPackageAttributes)
					{
						if ((registerCommonComponentsForDevelopers && commonComponentAttr.TargetUserGroup == TargetCommonComponentUserGroup.Developer) ||
							(registerCommonComponentsForTesters && commonComponentAttr.TargetUserGroup == TargetCommonComponentUserGroup.Tester || commonComponentAttr.TargetUserGroup == TargetCommonComponentUserGroup.User))
						{
							FileInfo fileInfo = new FileInfo(Path.GetDirectoryName(oAssembly.Location) + "\\" + commonComponentAttr.FileName);
							if (!fileInfo.Exists)
							{
								// A missing file stops processing of this assembly's remaining
								// common components, but class registration still follows.
								LogErrorMessage(packageID, oAssembly.Location, "Common component '" + fileInfo.FullName + "' cannot be found."); break;
							}
							try
							{
								// Same exact-value dispatch as in unregistration, with regsvr32 /s
								// and gacutil /silent /i for installation.
								if (commonComponentAttr.Type == CommonComponentType.COM)
								{
									startInfo = new ProcessStartInfo(REGISTRATION_UTILITY_COM, "/s \"" + fileInfo.FullName + "\"");
								}
								else if (commonComponentAttr.Type == CommonComponentType.SharedAssembly)
								{
									startInfo = new ProcessStartInfo(GacPath, "/silent /i \"" + fileInfo.FullName + "\"");
								}
								else if (commonComponentAttr.Type == (CommonComponentType.SharedAssembly | CommonComponentType.COM))
								{
									startInfo = new ProcessStartInfo(GacPath, "/silent /i \"" + fileInfo.FullName + "\"");
									RegisterAssemblyForCOM(fileInfo.FullName);
								}
								else if (commonComponentAttr.Type == (CommonComponentType.Assembly | CommonComponentType.COM))
								{
									RegisterAssemblyForCOM(fileInfo.FullName);
									continue;
								}
								else if (commonComponentAttr.CustomRegisterTool != null)
								{
									commonComponentAttr.CustomRegisterTool.RegisterComponent(commonComponentAttr.FileName);
									continue;
								}
								startInfo.WindowStyle = ProcessWindowStyle.Hidden;
								startInfo.UseShellExecute = false;
								startInfo.RedirectStandardError = true;
								Process process = new Process();
								process.StartInfo = startInfo;
								process.Start();
								process.WaitForExit();
								string erorStream = process.StandardError.ReadToEnd();
								if (erorStream != null && erorStream != "")
								{
									LogErrorMessage(packageID, oAssembly.Location, "Registration of common component '" + fileInfo.FullName + "' required by failed.", erorStream);
								}
								else if (process.ExitCode != 0)
								{
									LogErrorMessage(packageID, oAssembly.Location, "Registration of common component '" + fileInfo.FullName + "' required by failed.", "Exit Code=" + process.ExitCode.ToString());
								}
							}
							catch (Exception exception)
							{
								LogError(packageID, oAssembly.Location, "Registration of common component '" + fileInfo.FullName + "' failed.", exception);
							}
						}
					}
				}
				//classes
				if (logProgress)
				{
					LogProgressMessage("Registration of class level attributes started...");
				}
				Type[] oTypeArray = null;
				try
				{
					oTypeArray = oAssembly.GetTypes();
				}
				catch (Exception exp)
				{
					// Types are all-or-nothing: on failure the loader messages of a
					// ReflectionTypeLoadException are appended, each on a new tab-indented line,
					// and class registration is skipped for this assembly.
					string innerException = "";
					if (typeof(ReflectionTypeLoadException).IsInstanceOfType(exp))
					{
						ReflectionTypeLoadException loadException = (ReflectionTypeLoadException)exp;
						foreach (Exception internalException in loadException.LoaderExceptions)
						{
							innerException += "\n\t(" + internalException.Message + ")";
						}
					}
					LogErrorMessage(packageID, oAssembly.Location, "Failed to load assembly types .", innerException);
					oTypeArray = null;
				}
				if (oTypeArray != null)
				{
					foreach (Type oType in oTypeArray)
					{
						// Only classes are inspected; interfaces, structs and enums are ignored.
						if (oType.IsClass)
						{
							//class attributes
							object[] oAttributeArray = null;
							try
							{
								oAttributeArray = oType.GetCustomAttributes(typeof(IRegisterable), false);
							}
							catch
							{
								LogErrorMessage(packageID, oAssembly.Location, "Assembly registration failed unable to load class level registration attributes.");
								return;
							}
							if (oAttributeArray.Length > 0 && packageID == null)
							{
								LogErrorMessage(packageID, oAssembly.Location, "Assembly registration failed because it doesn't contain information about related package.");
								return;
							}
							foreach (IRegisterable oRegisterable in oAttributeArray)
							{
								if (oRegisterable.Verify(m_Registry, packageID, AttributeTargets.Class, oType))
								{
									oRegisterable.Register(m_Registry, packageID, packageRevision, AttributeTargets.Class, oType);
								}
							}
							//method attributes
							MethodInfo[] oMethodInfoArray = null;
							// Failure to read methods is logged and processing goes on with
							// properties, while failure to read the attributes of any single
							// member ends the whole assembly.
							try
							{
								// GetMethods() returns public instance and static methods,
								// including inherited ones, so attributes on non-public methods
								// are not seen.
								oMethodInfoArray = oType.GetMethods();
							}
							catch
							{
								LogErrorMessage(packageID, oAssembly.Location, "Assembly registration failed to load methods type information in class '" + oType.FullName + "'.");
							}
							if (oMethodInfoArray != null)
							{
								foreach (MethodInfo oMethodInfo in oMethodInfoArray)
								{
									oAttributeArray = null;
									try
									{
										oAttributeArray = oMethodInfo.GetCustomAttributes(typeof(IRegisterable), false);
									}
									catch (Exception exp)
									{
										LogError(packageID, oAssembly.Location, "Assembly registration failed unable to load method level registration attributes.", exp);
										return;
									}
									if (oAttributeArray.Length > 0 && packageID == null)
									{
										LogErrorMessage(packageID, oAssembly.Location, "Assembly registration failed because it doesn't contain information about related package.");
										return;
									}
									foreach (IRegisterable oRegisterable in oAttributeArray)
									{
										if (oRegisterable.Verify(m_Registry, packageID, AttributeTargets.Method, oMethodInfo))
										{
											oRegisterable.Register(m_Registry, packageID, packageRevision, AttributeTargets.Method, oMethodInfo);
										}
									}
								}
							}
							//property attributes
							PropertyInfo[] oPropertyInfoArray = null;
							try
							{
								// Likewise only public properties are inspected.
								oPropertyInfoArray = oType.GetProperties();
							}
							catch (Exception exp)
							{
								LogError(packageID, oAssembly.Location, "Assembly registration failed to load properties type information in class '" + oType.FullName + "'.", exp);
							}
							if (oPropertyInfoArray != null)
							{
								foreach (PropertyInfo oPropertyInfo in oPropertyInfoArray)
								{
									try
									{
										oAttributeArray = oPropertyInfo.GetCustomAttributes(typeof(IRegisterable), false);
									}
									catch (Exception exp)
									{
										LogError(packageID, oAssembly.Location, "Assembly registration failed unable to load property level registration attributes.", exp);
										return;
									}
									if (oAttributeArray.Length > 0 && packageID == null)
									{
										LogErrorMessage(packageID, oAssembly.Location, "Assembly registration failed because it doesn't contain information about related package.");
										return;
									}
									foreach (IRegisterable oRegisterable in oAttributeArray)
									{
										if (oRegisterable.Verify(m_Registry, packageID, AttributeTargets.Property, oPropertyInfo))
										{
											oRegisterable.Register(m_Registry, packageID, packageRevision, AttributeTargets.Property, oPropertyInfo);
										}
									}
								}
							}
						}
					}
				}
			}
		}

		/// <summary>
		/// Resolves gacutil.exe lazily on first use and caches it until InitRegistry resets it;
		/// throws when it cannot be found, which callers catch per common component.
		/// </summary>
		private string GacPath
		{
			get
			{
				if (m_GacUtilityPath == null)
				{
					if (!SetGacUtilityPath())
					{
						throw new Exception("Registration utility 'GacUtil.EXE' wasn't found.");
					}
				}
				return m_GacUtilityPath;
			}
		}
		
		/// <summary>
		/// Reads InstallDir from HKLM, climbs two folders and appends the relative SDK path.
		/// Example: InstallDir C:\VS\Common7\IDE gives C:\VS\SDK\v2.0\bin\gacutil.exe. Returns
		/// false if the key or value is missing, the path is invalid or the file does not exist.
		/// </summary>
		private bool SetGacUtilityPath()
		{
			FileInfo oStudioGacUtilFile;
			bool bSucceeded = false;
			RegistryKey oStudioKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(REG_STUDIO_PATH);
			if (oStudioKey != null)
			{
				//Read Process file path from registry
				string sInstallPath = (string)oStudioKey.GetValue(REG_INSTALL_PATH);
				if (sInstallPath != null)
				{
					DirectoryInfo oStudioDir = null;
					try
					{
						oStudioDir = new DirectoryInfo(sInstallPath);
					}
					catch
					{
						return false;
					}
					oStudioGacUtilFile = new FileInfo(oStudioDir.Parent.Parent.FullName + GACUTIL_REL_PATH);
					if (oStudioGacUtilFile.Exists)
					{
						m_GacUtilityPath = oStudioGacUtilFile.FullName;
						bSucceeded = true;
					}
				}
			}
			return bSucceeded;
		}

		/// <summary>
		/// Registers the assembly's managed types for COM with
		/// AssemblyRegistrationFlags.SetCodeBase, which records the file location in the
		/// registration. RegisterAssembly returns false when no types were registered, which
		/// becomes an exception for the caller's per-component handler.
		/// </summary>
		private void RegisterAssemblyForCOM(string assemblyPath)
		{
			// Load the assembly.
			Assembly textAssembly = Assembly.LoadFile(assemblyPath);

			// Create a RegistrationServices instance.
			RegistrationServices regAssembly = new RegistrationServices();
			if (!regAssembly.RegisterAssembly(textAssembly, AssemblyRegistrationFlags.SetCodeBase))
			{
				throw (new Exception("Failed to register '" + textAssembly.Location + "' for COM interoperability"));
			}
		}

		/// <summary>
		/// Reverse of RegisterAssemblyForCOM; a false result from UnregisterAssembly becomes an
		/// exception.
		/// </summary>
		private void UnregisterAssemblyForCOM(string assemblyPath)
		{
			// Load the assembly.
			Assembly textAssembly = Assembly.LoadFile(assemblyPath);

			// Create a RegistrationServices instance.
			RegistrationServices regAssembly = new RegistrationServices();
			if (!regAssembly.UnregisterAssembly(textAssembly))
			{
				throw (new Exception("Failed to unregister '" + textAssembly.Location + "'."));
			}
		}

		/// <summary>
		/// Records an error for the current run in the progress log, if any, and in the dialog. The
		/// dialog must exist and not be disposed, otherwise an exception is thrown, so this may
		/// only be called while ProceedApplication is running. Details are joined with ';', no
		/// details give a null string, and the assembly path is shown relative to the startup
		/// folder.
		/// </summary>
		public static void LogErrorMessage(string package, string assembly, string description, params string[] details)
		{
			string detailsString = null;
			if (details.Length > 0)
			{
				detailsString = String.Join(";", details);
			}
			RegistrationLogItem oLogItem = new RegistrationLogItem(package, RegistrationHelper.GetRelativeApplicationPath(assembly), description, detailsString);
			if (m_ProgressLogManager != null)
			{
				m_ProgressLogManager.AddItem(oLogItem);
			}
			if (m_RegistrationDialog != null && !m_RegistrationDialog.IsDisposed)
			{
				m_RegistrationDialog.LogItem(oLogItem);
			}
			else
			{
				throw (new Exception("Illegal use of RegistrationHelper.LogMessage method"));
			}
		}

		/// <summary>
		/// Like LogErrorMessage but keeps the exception in the log item; it only checks that the
		/// dialog is not null.
		/// </summary>
		public static void LogError(string package, string assembly, string description, Exception exception)
		{
			RegistrationLogItem oLogItem = new RegistrationLogItem(package, RegistrationHelper.GetRelativeApplicationPath(assembly), description, exception);
			if (m_ProgressLogManager != null)
			{
				m_ProgressLogManager.AddItem(oLogItem);
			}
			if (m_RegistrationDialog != null)
			{
				m_RegistrationDialog.LogItem(oLogItem);
			}
			else
			{
				throw (new Exception("Illegal use of RegistrationHelper.LogMessage method"));
			}
		}

		/// <summary>
		/// Does nothing when progress logging was not requested or outside a run.
		/// </summary>
		public static void LogProgressMessage(string message)
		{
			if (m_ProgressLogManager != null)
			{
				m_ProgressLogManager.AddItem(message);
			}
		}

		/// <summary>
		/// Removes each dataClass node whose BusinessClass attribute is empty and reports it under
		/// the id of the node two levels up; a failure reading that id is not reported itself.
		/// </summary>
		private void VerifyDataClasses()
		{
			string sPackageName = null;
			foreach (CRegistryNode dataClassNode in m_Registry.SelectNodes("//dataClass[@BusinessClass='']"))
			{
				try
				{
					sPackageName = dataClassNode.ParentNode.ParentNode.Attributes["id"];
				}
				catch
				{
				}
				LogErrorMessage(sPackageName, null, "Registration of data class \"" + dataClassNode.Attributes["name"] + "\" failed because it's missing service class association");
				dataClassNode.ParentNode.RemoveRegistryNode(dataClassNode);
			}
		}

		/// <summary>
		/// Saves the registry according to the choice made in the report dialog. Cancel sets exit
		/// code 1 and saves nothing; Ignore sets exit code 2 and still saves; any other result
		/// saves with the exit code unchanged. An existing file is backed up first.
		/// </summary>
		protected void UpdateRegistry(bool logProgress)
		{
			//error reporting
			if (m_RegistrationDialog.DialogResult == DialogResult.Cancel)
			{
				if (logProgress)
				{
					LogProgressMessage("Registration was aborted");
				}
				Environment.ExitCode = APPLICATION_EXIT_CODE_REGISTRATION_ABORTED;
				return;
			}
			else if (m_RegistrationDialog.DialogResult == DialogResult.Ignore)
			{
				if (logProgress)
				{
					LogProgressMessage("Registration was finished with erros");
				}
				Environment.ExitCode = APPLICATION_EXIT_CODE_REGISTRATION_WITH_ERRORS;
			}
			//updating registry file
			if (logProgress)
			{
				LogProgressMessage("Updating registry file...");
			}
			FileInfo registryFileInfo = new FileInfo(m_RegistryPath);
			if (registryFileInfo.Exists)
			{
				if ((registryFileInfo.Attributes & FileAttributes.ReadOnly) == FileAttributes.ReadOnly)
				{
					// In silent mode the read-only file is replaced without asking; interactively,
					// any answer but Yes aborts with exit code 1.
					if (ApplicationCommands.Silent.IsEmpty &&
						CReports.ReportInfo("Existing registry file is read-only. Do you really want to replace it by new registration?", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) != DialogResult.Yes)
					{
						Environment.ExitCode = APPLICATION_EXIT_CODE_REGISTRATION_ABORTED;
						return;
					}
					//remove read-only attribute
					try
					{
						// Subtracting the flag is valid only because the check above proved it is
						// set.
						registryFileInfo.Attributes -= FileAttributes.ReadOnly;
					}
					catch (Exception exp)
					{
						CReports.ReportError(exp);
						Environment.ExitCode = APPLICATION_EXIT_CODE_UNEXPECTED_ERROR;
						return;
					}
				}
				//backup registry file
				int fileTypeIndex = m_RegistryPath.LastIndexOf(".");
				if (fileTypeIndex > -1)
				{
					// Example: C:\App\registry.xml is backed up to C:\App\registry.old,
					// overwriting any earlier backup.
					string backupPath = m_RegistryPath.Substring(0, fileTypeIndex) + REGISTRY_FILE_BACKUP_EXTENSION;
					FileInfo backupFileInfo = new FileInfo(backupPath);
					bool canBeUpdated = true;
					// A backup that stays read-only is reported and not refreshed, but the new
					// registry is still saved below.
					if (backupFileInfo.Exists && (backupFileInfo.Attributes & FileAttributes.ReadOnly) == FileAttributes.ReadOnly)
					{
						try
						{
							backupFileInfo.Attributes -= FileAttributes.ReadOnly;
						}
						catch
						{
							CReports.ReportInfo("Unable to overwrite backup registry file '" + backupPath + "'", MessageBoxButtons.OK, MessageBoxIcon.Error);
							canBeUpdated = false;
						}
					}
					if (canBeUpdated)
					{
						registryFileInfo.CopyTo(backupPath, true);
					}
				}
				else
				{
					// With no dot in the path no backup is made; the save below still happens.
					CReports.ReportInfo("Unable to create backup registry file.", MessageBoxButtons.OK, MessageBoxIcon.Error);
				}
			}
			//save new registry file
			try
			{
				m_Registry.Save(m_RegistryPath);
			}
			catch (Exception exp)
			{
				CReports.ReportError(exp);
				Environment.ExitCode = APPLICATION_EXIT_CODE_UNEXPECTED_ERROR;
				return;
			}
		}

		/// <summary>
		/// Counts progress segments: each folder at maximunNestingLevel counts 1, and a shallower
		/// folder counts the sum over its subfolders, or 1 when that sum is 0. The root therefore
		/// always yields at least 1.
		/// </summary>
		private int GetProgressSegmentsByFoldersCount(DirectoryInfo directoryRoot, int maximunNestingLevel, int currentNestingLevel)
		{
			int segmentsCount = 0;
			if (currentNestingLevel < maximunNestingLevel)
			{
				foreach (DirectoryInfo directory in directoryRoot.GetDirectories())
				{
					if (directory != directoryRoot)
					{
						segmentsCount += GetProgressSegmentsByFoldersCount(directory, maximunNestingLevel, currentNestingLevel + 1);
					}
				}
			}
			return (segmentsCount == 0 ? 1 : segmentsCount);
		}

		/// <summary>
		/// Returns the path relative to Application.StartupPath while keeping the original casing.
		/// Example: startup folder C:\App and C:\APP\Bin\x.dll give Bin\x.dll; null gives null.
		/// </summary>
		public static string GetRelativeApplicationPath(string absolutePath)
		{
			if (absolutePath != null)
			{
				string lowerAbsolutePath = absolutePath.ToLower();
				// Matches the startup folder case-insensitively and only as a leading prefix
				// followed by a directory separator. Paths outside the folder come back unchanged.
				int indexOf = lowerAbsolutePath.IndexOf(Application.StartupPath.ToLower() + Path.DirectorySeparatorChar);
				if (indexOf == 0)
				{
					return absolutePath.Substring(Application.StartupPath.Length + 1);
				}
				return absolutePath;
			}
			return null;
		}

		/// <summary>
		/// Parses a decimal revision; null, text that is not a number, or a value outside the Int32
		/// range gives -1. Example: '12' gives 12.
		/// </summary>
		public static long ParseRevisionNumber(string revisionString)
		{
			long revision = -1;
			if (revisionString != null)
			{
				try
				{
					revision = Convert.ToInt32(revisionString);
				}
				catch
				{
					revision = -1;
				}
			}
			return revision;
		}
		#endregion

		#region Events
		/// <summary>
		/// Only clears the flag; the running loop notices it at its next check and throws
		/// RegistrationTerminationException.
		/// </summary>
		private void RegistrationDialog_Cancelled(object sender, EventArgs e)
		{
			m_IsRegistering = false;
		}
		#endregion
	}
}
