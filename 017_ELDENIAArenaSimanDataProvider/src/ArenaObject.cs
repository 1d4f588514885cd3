using System;
using System.Reflection;
using System.Security;
using System.Runtime.InteropServices;

namespace ELDENIA.Arena.SimanDataProvider
{
	/// <summary>
	/// Thin wrapper for <see cref="IArenaApp"/> interface.
	/// </summary>
	[DefaultMember("Name"), Guid("F9FC9A7E-7887-4C25-A02C-7808998476D7"), ComSourceInterfaces("Arena.IArenaEvents\0"), ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FAppObject | TypeLibTypeFlags.FCanCreate | TypeLibTypeFlags.FPreDeclId)]
	public class ArenaObject : MarshalByRefObject, IArenaApp, IArenaEvents, IDisposable
	{
		private const string ProgId = "Arena.Application";

		private bool m_isDisposed;
		private IArenaApp m_arenaApp;
		private VisualizationObject m_visualization;
		private SinkHelper<IArenaEvents, IArenaApp> m_helper;

		[DllImport("ole32.dll", PreserveSig = false)]
		[SuppressUnmanagedCodeSecurity]
		[SecurityCritical]
		private static extern void CLSIDFromProgIDEx([MarshalAs(UnmanagedType.LPWStr)] string progId, out Guid clsid);

		[DllImport("ole32.dll", PreserveSig = false)]
		[SuppressUnmanagedCodeSecurity]
		[SecurityCritical]
		private static extern void CLSIDFromProgID([MarshalAs(UnmanagedType.LPWStr)] string progId, out Guid clsid);

		/// <summary>
		/// Tries the extended lookup first and falls back to the plain one; only if both fail is
		/// the application treated as unregistered.
		/// </summary>
		private static void CheckArenaApplication()
		{
			Guid guid;
			try
			{
				CLSIDFromProgIDEx(ArenaObject.ProgId, out guid);
				return;
			}
			catch (Exception)
			{
			}
			try
			{
				CLSIDFromProgID(ArenaObject.ProgId, out guid);
			}
			catch
			{
				throw new Exception("Arena application not registered for COM.");
			}
		}

		private static IArenaApp CreateArenaApplication()
		{
			// There is no COM activation on Mono: the class whose ProgId fits is made, as VB's
			// CreateObject does.
			return (IArenaApp)Microsoft.VisualBasic.Interaction.CreateObject(ArenaObject.ProgId);
		}

		public static bool IsArenaApplicationRunning
		{
			get { return (ObtainArenaApplication() != null); }
		}

		/// <summary>
		/// Returns the instance made by its ProgId (there is no running object table on Mono), otherwise
		/// null; every failure is swallowed.
		/// </summary>
		private static IArenaApp ObtainArenaApplication()
		{
			try
			{
				return (Microsoft.VisualBasic.Interaction.CreateObject(ArenaObject.ProgId) as IArenaApp);
			}
			catch
			{
			}

			return null;
		}

		private static ArenaObject m_instance;

		/// <summary>
		/// A new wrapper is made whenever the cached one is missing, disposed, or its COM
		/// application no longer answers.
		/// </summary>
		public static ArenaObject Instance
		{
			get
			{
				// Enforce singleton-ness...
				if (m_instance == null || 
					m_instance.IsDisposed || 
					!m_instance.IsAlive)
				{
					m_instance = new ArenaObject();
				}
				return m_instance;
			}
		}

		/// <summary>
		/// Never expire this object
		/// </summary>
		public override object InitializeLifetimeService()
		{
			return null;
		}

		/// <summary>
		/// Occurs when an object fires an IArenaEvents_StatusNotificationEventHandler event.
		/// </summary>
		public event StatusNotificationEventHandler StatusNotification;

		#region Constructor(s)
		/// <summary>
		/// Initializes a new instance of the <see cref="ArenaObject"/> class.
		/// </summary>
		private ArenaObject()
		{
			CheckArenaApplication();
			InitArenaObject();
		}

		~ArenaObject()
		{
			if (!IsDisposed)
			{
				Dispose();
			}
		}
		#endregion Constructor(s)

		#region IDisposable Members

		/// <summary>
		/// Gets whether this object has been disposed.
		/// </summary>
		public bool IsDisposed
		{
			get { return m_isDisposed; }
		}

		/// <summary>
		/// Releases COM/Interop objects and references.
		/// </summary>
		public void Dispose()
		{
			// Visualization is released before the application it came from, and events are
			// unsubscribed before the COM reference is released.
			if (m_visualization != null)
			{
				m_visualization.Dispose();
				m_visualization = null;
			}

			if (m_arenaApp != null)
			{
				m_helper.Unsubscribe();
				Marshal.ReleaseComObject(m_arenaApp);
				m_arenaApp = null;
			}

			m_isDisposed = true;
		}
		#endregion IDisposable Members

		/// <summary>
		/// Probes the COM object by reading FullName; any exception, including a null reference,
		/// counts as not alive.
		/// </summary>
		public bool IsAlive
		{
			get
			{
				try
				{
					string name = this.m_arenaApp.FullName;
				}
				catch
				{
					return false;
				}

				return true;
			}
		}
			
		/// <summary>
		/// Initializes the ArenaObject
		/// </summary>
		protected void InitArenaObject()
		{
			// Release the previous reference and its event sink...
			if (m_arenaApp != null)
			{
				try
				{
					m_helper.Unsubscribe();
				}
				catch
				{
				}
				Marshal.ReleaseComObject(m_arenaApp);
				m_arenaApp = null;
			}

			// Try to obtain an Arena reference...
			m_arenaApp = ObtainArenaApplication();

			// Create a new instance if we didn't get one...
			if (m_arenaApp == null)
			{
				m_arenaApp = CreateArenaApplication();
			}

			// Hookup COM events...
			m_visualization = null;
			// When no application could be got or created, the object disposes itself, leaving
			// IsDisposed true.
			if (m_arenaApp != null)
			{
				m_helper = new SinkHelper<IArenaEvents, IArenaApp>(this, m_arenaApp);
				m_helper.Subscribe();
			}
			else
			{
				Dispose();
			}
		}

		#region IArenaApp Members

		/// <summary>
		/// Gets a reference to the Arena application.
		/// </summary>
		public IArenaApp Application
		{
			get
			{
				// Reconnects on each access if the application has gone, so every member below
				// goes through this check.
				if (!IsArenaApplicationRunning || !IsAlive)
				{
					InitArenaObject();
				}
				return m_arenaApp;
			}
		}

		/// <summary>
		/// Activates the Arena application.
		/// </summary>
		public void Activate()
		{
			Application.Activate();
		}

		/// <summary>
		/// Gets the active model.
		/// </summary>
		public IModel ActiveModel
		{
			get { return Application.ActiveModel; }
		}

		/// <summary>
		/// Sets an event filter for the Arena application.
		/// </summary>
		public void EventFilter(smEventFilterOption nOption, int nValue)
		{
			Application.EventFilter(nOption, nValue);
		}

		/// <summary>
		/// Gets the full name of the Arena application.
		/// </summary>
		public string FullName
		{
			get { return Application.FullName; }
		}

		IVisualization IArenaApp.Visualization
		{
			get { return Application.Visualization; }
		}

		public VisualizationObject GetVisualization(IModel model)
		{
			if (m_visualization == null)
				m_visualization = new VisualizationObject(null);

			// One wrapper is reused and reattached to the visualization of whichever model is
			// passed in.
			m_visualization.Attach(m_arenaApp.GetVisualization(model));

			return m_visualization;
		}

		IVisualization IArenaApp.GetVisualization(IModel model)
		{
			return GetVisualization(model);
		}

		/// <summary>
		/// Checks whether the specified feature is licensed.
		/// </summary>
		public bool HasFeature(int feature)
		{
			return Application.HasFeature(feature);
		}

		/// <summary>
		/// Gets whether Arena has an OptQuest license.
		/// </summary>
		public bool HasOptQuestLicense
		{
			get { return Application.HasOptQuestLicense; }
		}

		public void InvokeAddIn(string AddInName)
		{
			Application.InvokeAddIn(AddInName);
		}

		/// <summary>
		/// Gets the license type of the Arena application.
		/// </summary>
		public smLicenseType LicenseType
		{
			get { return Application.LicenseType; }
		}

		/// <summary>
		/// Gets the collection of models.
		/// </summary>
		public IModels Models
		{
			get { return Application.Models; }
		}

		/// <summary>
		/// Gets the name of the Arena application.
		/// </summary>
		public string Name
		{
			get { return Application.Name; }
		}

		public object Pan
		{
			get { return Application.Pan; }
		}

		public object Panels
		{
			get { return Application.Panels; }
		}

		/// <summary>
		/// Gets a reference to the parent object.
		/// </summary>
		public IArenaApp Parent
		{
			get { return Application.Parent; }
		}

		/// <summary>
		/// Quits Arena.
		/// </summary>
		public void Quit()
		{
			Application.Quit();
		}

		/// <summary>
		/// Sets text for the status bar.
		/// </summary>
		public void SetStatusBarText(string text)
		{
			Application.SetStatusBarText(text);
		}

		/// <summary>
		/// Shows the Arena application.
		/// </summary>
		public void Show(smWindowStyleType style)
		{
			Application.Show(style);
		}

		/// <summary>
		/// Gets a reference to the Visual Basic environment.
		/// </summary>
		public object VBE
		{
			get { return Application.VBE; }
		}

		/// <summary>
		/// Gets the version of the Arena application.
		/// </summary>
		public int Version
		{
			get { return Application.Version; }
		}

		/// <summary>
		/// Gets or sets whether the Arena application is visible.
		/// </summary>
		public bool Visible
		{
			get { return Application.Visible; }
			set { Application.Visible = value; }
		}

		/// <summary>
		/// Updates animation.
		/// </summary>
		public void refresh()
		{
			Application.refresh();
		}

		/// <summary>
		/// Notifies the application that OptQuest optimization have completed or stopped.
		/// </summary>
		public void OptQuestClosed()
		{
			Application.OptQuestClosed();
		}

		/// <summary>
		/// Notifies the application that OptQuest optimization has begun.
		/// </summary>
		public void OptQuestOpened()
		{
			Application.OptQuestOpened();
		}
		#endregion IArenaApp Members

		#region IArenaEvents Members

		void IArenaEvents.StatusNotification(int nType, int nInfo, string sText)
		{
			if (StatusNotification != null)
				StatusNotification(nType, nInfo, sText);
		}
		#endregion IArenaEvents Members
	}
}
