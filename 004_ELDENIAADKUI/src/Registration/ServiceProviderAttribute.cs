using System;
using System.Reflection;
using ELDENIA.ADK.UI.MenuItems;
using ELDENIA.ADK.UI.Registration.Elements;
using ELDENIA.ADK.UI;


namespace ELDENIA.ADK.UI.Registration
{
	/// <summary>
	/// ServiceProviderAttribute class designates that class is service provider.
	/// </summary>
	[AttributeUsage(AttributeTargets.Class)]
	public class ServiceProviderAttribute : Attribute, IRegisterable
	{
		
		private ServiceStartup m_startUp;
		private string[] m_dependencies;


		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="dependencies">Dependencies</param>
		/// <param name="startup">Startup</param>
		public ServiceProviderAttribute(ServiceStartup startup, string[] dependencies)
		{
			m_startUp = startup;
			m_dependencies = dependencies;
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="startup">Startup</param>
		/// <param name="dependency">The one service this one depends on</param>
		public ServiceProviderAttribute(ServiceStartup startup, string dependency)
			: this(startup, new string[] { dependency })
		{
		}

		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="startup">Startup</param>
		public ServiceProviderAttribute(ServiceStartup startup)
		{
			m_startUp = startup;
			m_dependencies = null;
		}

		//////////////////////////////////////////////////////////////////////////////////////////////
		///<summary>
		/// Get Startup.
		///</summary>
		public ServiceStartup StartUp
		{
			get 
			{
				return m_startUp;
			}
		}
		//////////////////////////////////////////////////////////////////////////////////////////////
		///<summary>
		/// Get Depedencies.
		///</summary>
		public string[] Dependencies
		{
				get 
				{
					return m_dependencies;
				}
			
		}


		#region IRegisterable Members

		/// <summary>
		/// Attribute verification method
		/// </summary>
		/// <param name="registry">Registry implementation.</param>
		/// <param name="applicationPackageID">Application package ID.</param>
		/// <param name="customAttributeProviderType">Type of member where attribute is hooked. This type should be validated with DynamicClassProviderType.</param>
		/// <param name="customAttributeProvider">Member to which attribute is attached to.</param>
		/// <returns>True if attribute is verified.</returns>
		bool IRegisterable.Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			Type t = (Type) customAttributeProvider;
			// Services in the default package need only implement IDisposable. Any other package
			// requires IPackageService.
			Type baseClass = typeof(IDisposable);
			if (applicationPackageID != CServiceManager.DefaultPackage)
				baseClass = typeof(IPackageService);
			if (baseClass.IsAssignableFrom(t))
				return true;
			else
			{
				RegistrationHelper.LogErrorMessage(applicationPackageID, t.Assembly.Location,
					"Registration of " + t.FullName + " class failed because it doesn't inherit from " + baseClass.FullName  +
				" interface.");
				return false;
			}
		}

		/// <summary>
		/// Attribute registration method
	/// </summary>
		/// <param name="registry">Registry implementation.</param>
		/// <param name="applicationPackageID">Application package ID.</param>
		/// <param name="revision">Registration revision.</param>
		/// <param name="customAttributeProviderType">Type of member where attribute is hooked. This type should be validated with DynamicClassProviderType.</param>
		/// <param name="customAttributeProvider">Member to which attribute is attached to.</param>
		void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			//registration in all cases whether default package or package
			Type t = (Type)customAttributeProvider;
			// The short class name becomes the service provider id, so service class names must be
			// unique within a package.
			string serviceProviderID = t.Name;
			string assembly = RegistrationHelper.GetRelativeApplicationPath(t.Assembly.Location);
			string className = t.FullName;
			bool isDevelopmentTool = false;

			// Inherited DebugAttribute also counts, which marks the service as a development tool.
			object[] attributes = t.GetCustomAttributes(typeof(DebugAttribute), true);
			if (attributes.Length > 0)
			{
				isDevelopmentTool = true;
			}

			// The startup mode is stored as its enum name, and dependencies are passed through,
			// possibly null.
			new ServiceProviderElement(registry, applicationPackageID, serviceProviderID, m_startUp.ToString(), assembly,
				className, m_dependencies, revision, isDevelopmentTool ? isDevelopmentTool.ToString() : null);
			
		}

		/// <summary>
		/// Attribute unregistration method
		/// </summary>
		/// <param name="registry">Registry implementation.</param>
		/// <param name="applicationPackageID">Application package ID.</param>
		/// <param name="revision">Registration revision.</param>
		/// <param name="customAttributeProviderType">Type of member where attribute is hooked. This type should be validated with DynamicClassProviderType.</param>
		/// <param name="customAttributeProvider">Member to which attribute is attached to.</param>
		void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
		}

		#endregion
	}
}
