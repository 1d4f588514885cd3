using System;
using System.Reflection;
using System.Windows.Forms;
using System.Xml.XPath;
using System.Collections.Generic;

using ELDENIA.ADK;
using ELDENIA.ADK.UI;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// Starts the application in a second application domain whose private bin path covers every
	/// installed package, so plugin assemblies resolve from their own folders.
	/// </summary>
	public class Executor
	{
		public static void StartApplication()
		{
			try
			{			
				// Create new application domain
				AppDomainSetup setup = AppDomain.CurrentDomain.SetupInformation;
				// We'll contruct the PrivateBinPath with paths to packages
				setup.PrivateBinPath = string.Join(";", GetPrivateBinPath()) + ";";
				AppDomain newDomain = System.AppDomain.CreateDomain(GeneralProperties.Instance.ProductName, AppDomain.CurrentDomain.Evidence, setup);
				// Creating the instance runs the private constructor inside the new domain, which
				// blocks in the message loop, so the unload below happens only after the
				// application exits.
				newDomain.CreateInstance(typeof(Executor).Assembly.FullName, typeof(Executor).FullName, false, BindingFlags.Instance | BindingFlags.NonPublic, null, null, null, null);
				// Unload the application domain
				AppDomain.Unload(newDomain);
			}
			catch(Exception exception)
			{
				// Only failures of domain setup or errors that escape the new domain reach this
				// handler; errors inside the run are reported there.
				CReports.ReportError( "Fatal application error occurred. Please contact the adminstrator with the following information:\n\n{0}", exception, ReportButtons.rbOKDetails);
			}
		}

		private static IEnumerable<string> GetPrivateBinPath()
		{
			yield return "bin";
			yield return "Common"; // package path for common module
			// Add all package paths
			foreach (CRegistryNode node in XPathRegistry.SelectNodesFromRegistryFile("//applicationPackages/package[@id!='" + CServiceManager.DefaultPackage + "']")) {
				yield return node.Attributes["defaultPath"];
			}
		}

		private Executor()
		{
			RunEngine();
		}
	
		/// <summary>
		/// This method is an entry point of the application
		/// </summary>
		private void RunEngine()
		{
			try
			{
				Application.EnableVisualStyles();
				Application.SetCompatibleTextRenderingDefault(false);

				// Initialization may throw StopManagerExecutionException to end the run without a
				// report.
				CServiceManager.InitializeSingleton(new ExecutionDriver());
				// With no parent form there is nothing to run, and the method falls through to
				// disposal.
				if (CServiceManager.Instance.Parent != null) {
					Application.Run(CServiceManager.Instance.Parent);
				}
			}
			catch(StopManagerExecutionException)
			{
				// We have a generic handler here to exit the application						
			}
			catch(Exception exception)
			{	
				// Test the InnerException for StopManagerException
				bool bSuppresException = false;
				
				Exception tempEx = exception;	
				// Walks the inner exception chain, so a stop request wrapped by reflection or
				// other layers is still treated as a silent exit.
				while (tempEx != null)
				{
					if (tempEx is StopManagerExecutionException) {
						bSuppresException = true;
						break;
					} else {
						tempEx = tempEx.InnerException;
					}
				}
			
				if (!bSuppresException)
				{
					CReports.ReportError(exception);
				}
			}
			finally
			{
				// Dispose here so that all exceptions thrown 
				// from there (tearing down) are reported with a report dialog.
				try
				{
					// NOTE: This will check the IsInitialized to check if the service manager was put into memory
					if (CServiceManager.IsInitialized)
					{
						CServiceManager.Instance.Dispose();
					}
				}
				catch(Exception ex)
				{
					CReports.ReportError(ex);
				}
			}
		}
	}
}
