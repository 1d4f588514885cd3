using System;
using System.Globalization;
using System.Windows.Forms;
using System.Threading;
using System.Collections;
using System.Collections.Generic;
using ELDENIA.ADK.UI.Commands;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.Services;

namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// Represents the concrete implementation of <see cref="IExecutionDriver"/>.
	/// </summary>
	/// <remarks>
    /// The service manager to implement interface <see cref="IManagerDriver"/>.
	/// </remarks>
	public class ExecutionDriver : IExecutionDriver, IManagerDriver, IDisposable
	{
		/// <summary>
		/// Fires when the application is about to exit.
		/// </summary>
		public event EventHandler DriverStop;

		#region Constructor

		/// <summary>
		/// Creates an object of type ExecutionDriver.
		/// </summary>
		public ExecutionDriver()
		{
			// Debug mode is on whenever a Debug command was supplied; it decides whether
			// debug-only services are loaded.
			m_debugMode = !(ApplicationCommands.Debug.IsEmpty);
            
            // Add our global exception handler
			Application.ThreadException += new ThreadExceptionEventHandler(OnThreadException);

			// Execute all pending non-service commands
			ApplicationCommands.Instance.ExecuteNonServiceCommands();

            // Set the UI and Application thread to predefined AppCultureInfo before migrating application to load 
            Thread.CurrentThread.CurrentCulture = AppCultureInfo;
            // Both cultures are fixed to en-US, with user overrides off, before loading, so
            // parsing and formatting do not depend on machine settings.
            Thread.CurrentThread.CurrentUICulture = AppCultureInfo;

        }
		#endregion

		#region IDisposable Members
		void IDisposable.Dispose() {
			OnDriverStop();
		}
		#endregion

		#region IExecutionDriver Members

		/// <summary>
		/// Returns a wrapped service of type <see cref="IServiceWrapper"/> for all services.
        /// registered under the <b>/package/serviceProviders/</b> section in the registry.
		/// </summary>
		/// <returns>IServiceWrapper - Service wrapper.</returns>
		public IEnumerable<IServiceWrapper> LoadServiceWrappers(String packageId) {
			// Lazy: the query runs on first enumeration, so m_rsp must be set by
			// ReceiveManagerInfo first. The package id is placed unescaped inside a quoted XPath
			// literal, so an id containing an apostrophe breaks the query.
			foreach (CRegistryNode oNode in m_rsp.SelectNodes("//applicationPackages/package[@id='" + packageId + "']/serviceProviders/serviceProvider"))  {
				IServiceWrapper sw = ServiceWrapper.FromRegistryNode(oNode, packageId);
				if(sw != null) {
					// Services marked Debug are returned only in debug mode.
					if (m_debugMode || !sw.Debug) {
						yield return sw;
					}
				}
			}
		}
		#endregion

		#region IManagerDriver Members

		/// <summary>
		/// Implement <b>receive manager info</b> method in <see cref="IManagerDriver"/> 
		/// to receive manager information.
		/// </summary>
		/// <param name="info">Manager information.</param>
		public void ReceiveManagerInfo(CServiceManager.ManagerInfo info) {
			// The registry service provider is wrapped and started here by hand, because every
			// later lookup in this class reads the registry through it.
			IServiceWrapper rspWrp = new ServiceWrapper(GetType().Assembly.Location, typeof(CRegistryServiceProvider), ServiceStartup.Auto, null, CServiceManager.DefaultPackage, false);
			info.ServiceWrappers.Add(rspWrp);
            rspWrp.StartService();
            m_rsp=(CRegistryServiceProvider)(rspWrp.Service);
		}

		/// <summary>
		/// Implement <b>load manager drivers</b> method in <see cref="IManagerDriver"/> 
		/// to load manager drivers wrappers in behalf of <see cref="CServiceManager"/>.
		/// </summary>
		public IEnumerable<IManagerDriverWrapper> LoadManagerDrivers() {
            // Also lazy; it runs only after ReceiveManagerInfo has set m_rsp.
            foreach (CRegistryNode oNode in m_rsp.SelectNodes("//applicationPackages/package[@id='" + CServiceManager.DefaultPackage + "']/managerDrivers/managerDriver"))  {
                IManagerDriverWrapper mdw = ManagerDriverWrapper.FromRegistryNode(oNode);
                yield return mdw;
            }
		}
		#endregion

		#region Event Handlers

		/// <summary>
		/// If the error report cannot be shown, a plain message is tried and the application exits
		/// either way.
		/// </summary>
		private void OnThreadException(object sender, ThreadExceptionEventArgs t) {						
			DialogResult result = DialogResult.Cancel;
			try {
                result = CReports.ReportError("An application error occurred. Please contact the adminstrator with the following information:\n\n{0}", t.Exception, ReportButtons.rbQuitDetailsContinue);
			}
			catch {
				try {
					MessageBox.Show("Fatal Error", GeneralProperties.Instance.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Stop);
				}
				finally {
					Application.Exit();
				}
			}

			// Quit in the report dialog returns Abort; any other result lets the application
			// continue.
			if(result == DialogResult.Abort)
				Application.Exit();
		}
		#endregion

		#region Event Firing
		/// <summary>
		/// Callback that is called before the application exits.
		/// </summary>
		protected virtual void OnDriverStop() {
			if(DriverStop != null) {
					DriverStop(this, EventArgs.Empty);
			}
		}
		#endregion

		#region Private Members
		private CRegistryServiceProvider    m_rsp;
		private bool m_debugMode;

        /// <summary>
        /// Culture user overrides are off, so regional settings cannot change the formats.
        /// </summary>
        public static readonly CultureInfo AppCultureInfo = new CultureInfo("en-US", false);
        public static readonly System.Globalization.RegionInfo UserRegionInfo = System.Globalization.RegionInfo.CurrentRegion;
		#endregion
	}
}
