// Core project model support custom registration via attributes.
// Following classes represents set of supported custom attributes.
// For detailed description of each attribute check out documentation of ELDENIA.ADK.UI.Registration.RegistrationHelper class.
// To enable some custom attribute for your application/plug-in, you need just mark your source file, or one of it's elements
// with required attribute.

using System;
using System.Reflection;
using System.Windows.Forms;
using System.Runtime.CompilerServices;
using ELDENIA.ADK.UI.Registration.Elements;
using System.IO;

[assembly: InternalsVisibleTo("Core.Test")]

namespace ELDENIA.ADK.UI.Registration
{
	#region Assembly level registration attributes

	/// <summary>
	/// Represents status bar panel. 
	/// </summary>  
	[AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
	public class StatusBarPanelAttribute : System.Attribute, IRegisterable
	{
		#region Members

		private string m_panelID;
		private int m_order;
		private string m_defLabel;
		private int m_width;
		private StatusBarPanelAutoSize m_autoSize;		

		#endregion

		#region Constructors
		/// <summary>
		/// Leaves the width at -1 and the auto-size at None, which Register turns into null entries
		/// so no width or auto-size is written for the panel.
		/// </summary>
		public StatusBarPanelAttribute(string panelID, int order)
		{
			m_panelID = panelID;
			m_order = order;
			m_defLabel = null;
			m_width = -1;
			m_autoSize = StatusBarPanelAutoSize.None;
		}

		public StatusBarPanelAttribute(string panelID, int order, string defaultLabel)
		{
			m_panelID = panelID;
			m_order = order;
			m_defLabel = defaultLabel;
			m_width = -1;
			m_autoSize = StatusBarPanelAutoSize.None;
		}

		public StatusBarPanelAttribute(string panelID, int order, string defaultLabel, StatusBarPanelAutoSize autosize)
		{
			m_panelID = panelID;
			m_order = order;
			m_defLabel = defaultLabel;
			m_width = -1;
			m_autoSize = autosize;
		}


		/// <summary>
		/// Only this overload sets an explicit width; the auto-size stays None, so width and
		/// auto-size are never both set by one declaration.
		/// </summary>
		public StatusBarPanelAttribute(string panelID, int order, string defaultLabel, int width)
		{
			m_panelID = panelID;
			m_order = order;
			m_defLabel = defaultLabel;
			m_width = width;
			m_autoSize = StatusBarPanelAutoSize.None;
		}


		#endregion

		


		#region Properties

		public string ID
		{
			get { return m_panelID; }
		}

		public string DefaultLabel
		{
			get { return m_defLabel; }
		}

		#endregion

		#region Methods


		/// <summary>
		/// Status bar panels have no precondition, so registration of this attribute always goes
		/// ahead.
		/// </summary>
		bool IRegisterable.Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			return true;
		}

		void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			// The order is written as its decimal text, e.g. order 3 gives "3"; a width of -1 and
			// an auto-size of None are passed as null rather than as text.
			new StatusBarPanelElement(registry, applicationPackageID, m_panelID, m_order.ToString(), m_defLabel, m_width == -1 ? null : m_width.ToString(), m_autoSize == StatusBarPanelAutoSize.None ? null : m_autoSize.ToString(), revision);
		}

		/// <summary>
		/// Unregistration is a no-op for panels; nothing is removed from the registry.
		/// </summary>
		void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
		}
		#endregion
	}

	/// <summary>
	/// Registers belonging of assembly (or CORE project) to application package (e.g. Classic, VIS .. etc). For interpretation of package version see ELDENIA.ADK.UI.VersionNumber class.
	/// 
	/// Operational preconditions:
	/// In order to possibility to run application package, it must be properly registered. This means, that assembly, or someone of its items containing PackageAttribute definition, must be loaded at least once.
	///
	/// Semantic notes:
	/// This doesn't mean, that all items of assembly containing memebership attribute items(like commands, tool dialgos, .. etc..) belongs to the package. Package attribute just tells registrator that containing classes description forms
	/// some logical part of specified package, which (the part) can be used (instantiated) for purpose of implementation of the application functionality, or for purpose of implementation of source code, which operates on the 
	/// whole application as a service (for those cases CORE without PackageAttribute can be used).
	/// 
	/// Requirements:
	/// Package ID and Package prefix (ID of package which owns this package on higher position in application hierarchy) must be unique in whole application location. Package prefix is optional, only root package
	///    doesn't have one.
	/// </summary>
	[AttributeUsage(AttributeTargets.Assembly)]
	public class PackageAttribute : System.Attribute, IRegisterable
	{
		#region Members

		private string m_PackageID;
		private string m_PackagePrefix;
		private VersionNumber m_Version;
		private int m_ComponentRevision;
		private string m_ReleaseNotesPath;
		private string m_HelpFilePath;

		#endregion

		#region Constructors

		public PackageAttribute(string packageID, string packagePrefix, string version, int componentRevision)
			: this(packageID, packagePrefix, version, componentRevision, null, null) { }

		/// <summary>
		/// The version string is parsed at once, so a malformed version is met when the attribute
		/// is read, not during Verify.
		/// </summary>
		public PackageAttribute(string packageID, string packagePrefix, string version, int componentRevision, string helpFilePath, string releaseNotesPath)
		{
			m_PackageID = packageID;
			m_PackagePrefix = packagePrefix;
			m_Version = new VersionNumber(version);
			m_ComponentRevision = componentRevision;
			m_HelpFilePath = helpFilePath;
			m_ReleaseNotesPath = releaseNotesPath;
		}
		#endregion

		#region Properties 

		public string PackageID
		{
			get { return m_PackageID; }
		}

		public string PackagePrefix
		{
			get { return m_PackagePrefix; }
		}


		public VersionNumber Version
		{
			get { return m_Version; }
		}

		public int ComponentRevision
		{
			get { return m_ComponentRevision; }
		}

		public string ReleaseNotesPath
		{
			get { return m_ReleaseNotesPath; }
		}

		public string HelpFilePath
		{
			get { return m_HelpFilePath; }
		}

		#endregion

		#region Methods

		/// <summary>
		/// Implements IRegisterable.Verify method
		/// </summary>
		/// <remarks>
		/// Returns false when m_Version contains partially specified version number (5 or 5.1).
		/// In that case the registration is aborted!
		/// </remarks>        
		/// <returns>Returns false when m_Version contains partially specified version number (5 or 5.1)</returns>
		bool IRegisterable.Verify(Registry registry, string packageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			// the m_Version should contain fully specified version number, that means: 5.1.1.1
			bool bResult = true;

			// Any number of parts other than four, e.g. "5" or "5.1", rejects the package and
			// stops its registration.
			if (m_Version.ValidDigit != 4)
			{
				// The attribute is assembly-level only, so the provider is always the declaring
				// assembly here.
				Assembly assembly = (Assembly) customAttributeProvider;
				RegistrationHelper.LogErrorMessage(packageID, assembly.Location, "Registration of '" + m_PackageID + "' package in assembly '" + assembly.FullName + "' failed because of incomplete package version information '" + m_Version.ToString() + "'. Full version number is required for package registration.");
				bResult = false;
			}
			return bResult;
		}

		void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{            
			Assembly assembly = (Assembly) customAttributeProvider;                
			FileInfo file = new FileInfo(assembly.Location);
			// The package location is stored relative to the application folder, taken from the
			// folder that holds the assembly file.
			PackageElement package = new PackageElement(registry, m_PackageID, m_PackagePrefix, RegistrationHelper.GetRelativeApplicationPath(file.DirectoryName), m_Version);

			// A help element is written only when at least one of the two paths is given; either
			// path may still be null inside it.
			if (m_HelpFilePath != null || m_ReleaseNotesPath != null)
			{
				new HelpElement(registry, m_HelpFilePath, m_ReleaseNotesPath);
			}
		}

		void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
		}
		#endregion
	}

	/// <summary>
	/// Declares membership of assembly in already registered package. Registration of the assembly fails when the owner package
	/// isn't registered or when its registered version is incompatible with the declared one.
	/// </summary>
	[AttributeUsage(AttributeTargets.Assembly)]
	public class PackageMembershipAttribute : System.Attribute, IRegisterable
	{
		#region Members

		private string m_PackageID;
		private VersionNumber m_Version;
		private int m_ComponentRevision;

		#endregion

		#region Constructors

		public PackageMembershipAttribute(string packageID, string version, int componentRevision)
		{
			m_PackageID = packageID;
			m_Version = new VersionNumber(version);
			m_ComponentRevision = componentRevision;
		}
		#endregion

		#region Properties

		public string PackageID
		{
			get { return m_PackageID; }
		}

		public VersionNumber Version
		{
			get { return m_Version; }
		}

		public int ComponentRevision
		{
			get { return m_ComponentRevision; }
		}

		#endregion

		#region Methods

		/// <summary>
		/// Checks the declared package against the version already in the registry, so the owner
		/// package must be registered before its members.
		/// </summary>
		bool IRegisterable.Verify(Registry registry, string packageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			bool bResult;
			Assembly assembly = (Assembly) customAttributeProvider;
			VersionNumber registeredVersion = PackageElement.CurrentVersion(registry, m_PackageID);

			// A registered version with no parts is read as the package not being registered at
			// all.
			if (registeredVersion.ValidDigit == 0)
			{
				RegistrationHelper.LogErrorMessage(packageID, assembly.Location, "Registration of " + assembly.FullName + " assembly failed because its package owner '" + m_PackageID + "' wasn't registered.");
				bResult = false;
			}
			else
			{
				// A membership declared with an empty version accepts any registered version;
				// otherwise the two must be compatible.
				bResult = m_Version.ValidDigit == 0 || m_Version.IsCompatible(registeredVersion);
				if (!bResult)
				{
					RegistrationHelper.LogErrorMessage(packageID, assembly.Location, "Registration of " + assembly.FullName + " assembly failed because it's version [" + m_Version + "] is incompatible with registered version of '" + m_PackageID + " package [" + registeredVersion + "]");
				}
			}
			return bResult;
		}

		/// <summary>
		/// Membership only gates registration through Verify; it writes nothing itself.
		/// </summary>
		void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
		}

		void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
		}
		#endregion
	}

	/// <summary>
	/// Registers new conditional separator in Menu bar.
	/// If condition is false, separators that are merged one after another is collapsed into one.
	/// If condition is true, separator is always visible.
	/// 
	/// No special declaration is needed for use.
	/// Conditional attribute has higher priority than consequent registered attributes: FirstInGroup, LastInGroup, GroupSeparate.
	/// Consequently registered separator attributes are collapsing into group of separators that are clasped
	/// by MenuItemSeparatorConditional attribute. Conditions cannot be stated inside of that group. 
	/// Condition is always checked after group separator collapsing. 
	/// Precedence for collapsing: MenuItemSeparatorConditional -> MenuItemFirstInGroup -> MenuItemLastInGroup -> MenuItemGroupSeparate.
	/// </summary>
	[AttributeUsage(AttributeTargets.Assembly | AttributeTargets.Method, AllowMultiple = true)]
	public class MenuItemSeparatorConditionalAttribute : System.Attribute, IRegisterable
	{
		#region Members

		/// <summary>
		/// Every conditional separator under one path gets the same item id, so the registry key is
		/// the path plus "/-1".
		/// </summary>
		private const string SEPARATOR_ID = "-1";
		private const string PATH_SEPARATOR = "/";

		private int m_MergeOrder;
		private string m_Condition;
		private string m_Path;

		#endregion

		#region Constructors

		public MenuItemSeparatorConditionalAttribute(string Path, int MergeOrder, string condition)
		{
			m_MergeOrder = MergeOrder;
			m_Path = Path;
			m_Condition = condition;
		}
		#endregion

		#region Methods
		bool IRegisterable.Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			return true;
		}

		void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			// Only the path, type, merge order and condition are written; the separator has no
			// label, action or states.
			new MainMenuItemElement(registry, applicationPackageID,
				m_Path + PATH_SEPARATOR + SEPARATOR_ID, null, MenuItemType.Separator.ToString(), null,
				  m_MergeOrder.ToString(), null, null, null,
				  null, null, null,
				  null, m_Condition, null, null, null);
		}

		void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
		}
		#endregion
	}

	/// <summary>
	/// Registers local settings template resource of the marked assembly.
	/// </summary>
	[AttributeUsage(AttributeTargets.Assembly, AllowMultiple = false)]
	public class LocalSettingsTemplateAttribute : System.Attribute, IRegisterable
	{
		private readonly string m_template;
		/// <summary>
		/// Constructor
		/// </summary>
		/// <param name="templateResource">Name of the template resource</param>
		public LocalSettingsTemplateAttribute(string templateResource)
		{
			m_template = templateResource;
		}

		public string TemplateResource
		{
			get
			{
				return m_template;
			}
		}
		#region IRegisterable Members

		public bool Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			return true;
		}

		/// <summary>
		/// The template is recorded against the assembly's path relative to the application folder.
		/// </summary>
		public void Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			string assemblyPath = RegistrationHelper.GetRelativeApplicationPath(
					((Assembly)customAttributeProvider).Location);
			new LocalSettingsTemplateElement(registry, applicationPackageID, assemblyPath, m_template, revision);
		}

		public void Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			// Not applicable
		}

		#endregion
	}

	#endregion

	#region Class/type context level registration attributes

	/// <summary>
	/// Marks declaring class as virtual DataClass. Needed due to back compatibility reasons. Please, use as less as possible.
	/// 
	/// Virtual DataClass could be used without any special declaration or class inheritance, it's just good to indicate it's virtual functionality.
	/// </summary>
	[AttributeUsage(AttributeTargets.Class)]
	public class VirtualDataClassAttribute : System.Attribute, IRegisterable
	{
		#region Constructors
		/// <summary>
		/// The data class name argument is not stored; registration uses the full name of the
		/// marked type instead.
		/// </summary>
		public VirtualDataClassAttribute(string dataClassName)
		{
		}

		#endregion

		#region Methods

		bool IRegisterable.Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			return true;
		}

		void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			Type dataClassType = (Type)customAttributeProvider;
			string fullName = dataClassType.FullName;

			// The flag is written as bool.TrueString to mark the data class as virtual.
			new DataClassElement(registry, applicationPackageID, fullName, bool.TrueString, revision);
		}

		void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
		}
		#endregion

	}

	/// <summary>
	/// Marks declaring class as option page class in extensible option dialog. 
	/// </summary>
	[AttributeUsage(AttributeTargets.Class)]
	public class OptionTopicAttribute : System.Attribute, IRegisterable
	{
		#region Members
		const string BASE_CLASS = "ELDENIA.ADK.UI.Services.OptionsPanel";

		private string m_ID;

		#endregion

		#region Constructors

		public OptionTopicAttribute(string id)
		{
			m_ID = id;
		}

		#endregion

		#region Properties

		public string ID
		{
			get { return m_ID; }
		}

		#endregion

        #region Methods
        #region Source analysis suppresions
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods", MessageId = "1",
            Justification = "Verify is not public")]
        #endregion
		bool IRegisterable.Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			// The class must derive from the options panel base class; checked by name, so the
			// base need not be referenced at compile time.
			Type registeredClass = (Type)customAttributeProvider;

			if (ReflectionHelper.InheritsClass(registeredClass, BASE_CLASS))
			{
				return true;
			}
			else
			{
				RegistrationHelper.LogErrorMessage(applicationPackageID, registeredClass.Assembly.Location, "Registration of " + registeredClass.FullName + " class failed because it doesn't inherit from ELDENIA.ADK.UI.Services.OptionsPanel base class.");
				return false;
			}
		}

        #region Source analysis suppresions
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods", MessageId = "2",
            Justification = "Registered is not public")]
        #endregion
		void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			Type registeredClass = (Type)customAttributeProvider;

			string assemblyPath = RegistrationHelper.GetRelativeApplicationPath(registeredClass.Assembly.Location);
			string classFullName = registeredClass.FullName;

			// The option topic is keyed by m_ID, so a second class using the same ID writes to the
			// same registry node.
			new OptionTopicElement(registry, applicationPackageID, m_ID, classFullName, assemblyPath, revision);                        
		}

        #region Source analysis suppresions
        [System.Diagnostics.CodeAnalysis.SuppressMessage("Microsoft.Design", "CA1062:ValidateArgumentsOfPublicMethods", MessageId = "2",
            Justification = "Unregister is not public")]
        #endregion
		void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
		}

		#endregion
	}

	/// <summary>
	/// Marks declaring method as main menu action re-computation activator. At the same time membership of main menu item is defined.
	/// Declaring class must implement System.IDisposable interface (e.g Command, or DocumentHandler)
	/// 
	/// Usable declaration:
	/// <code>
	/// /// <summary>
	/// /// Executor declaration.
	/// /// </summary>
	/// /// <remarks>
	/// /// Registration functionality:
	/// /// FullName attribute of main menu item registration is set to virtual value: [#virtual#] + "/" + "My executor".
	/// /// Default action is set to false.
	/// /// Shortcut key is set to value CTRL + ALT + N (not visible in context menu)
	/// /// No icon is assigned for appearance on toolbar.
	/// /// </remarks>
	/// [ContextMenuItemServiceProviderMethod("My executor", "&amp;Sample item", 0, null, "Sample item statusbar text", Shortcut.CtrlAltN, ExpressionIDs.EnableAlways, ExpressionIDs.VisibleAlways, DataClassNames.Anything)]
	/// void My_Test(object sender, System.EventArgs e)
	/// {
	/// 	System.Windows.Forms.MessageBox.Show("The executor is called");
	/// }
	/// </code>
	/// For detailed description of expressions see ELDENIA.ADK.UI.Services.ExpressionEvaluator class.
	/// </summary>
	[AttributeUsage(AttributeTargets.Method, AllowMultiple = true)]
	public class ContextMenuItemServiceProviderMethodAttribute : System.Attribute, IRegisterable
	{
		#region Members

		private const string ACTION_TYPE = "ServiceProvider";
		private const string FULLNAME_PREFIX_VIRTUAL = "#virtual#";

		private string m_FullName;
		private string m_DefaultLabel;
		private Shortcut m_Shortcut;

		private MenuItemMergeType m_MergeType;
		private int m_MergeOrder;

		private string m_IconID;
		private string m_StatusBarText;

		private string m_EnableState;
		private string m_VisibilityState;
		private string m_CheckState;

		private string m_ActionParameter;

		private string[] m_DataClasses;
		private string m_ToolTipExpression;
		bool m_IsDefault;
		#endregion

		#region Constructors

		public ContextMenuItemServiceProviderMethodAttribute(string fullName, string defaultLabel, int mergeOrder, string iconID, string statusBarText, Shortcut shortcut, params string[] dataClasses)
		{
			// Every full name is placed under the virtual root, e.g. "My executor" becomes
			// "#virtual#/My executor".
			m_FullName = FULLNAME_PREFIX_VIRTUAL + "/" + fullName;
			m_DefaultLabel = defaultLabel;
			m_MergeType = MenuItemMergeType.Undefined;
			m_MergeOrder = mergeOrder;
			m_Shortcut = shortcut;
			m_IconID = iconID;
			m_StatusBarText = statusBarText;
			m_EnableState = null;
			m_VisibilityState = null;
			m_CheckState = null;
			m_ActionParameter = null;
			m_DataClasses = dataClasses;
			m_ToolTipExpression = null;
			m_IsDefault = false;
		}

		public ContextMenuItemServiceProviderMethodAttribute(string fullName, string defaultLabel, int mergeOrder, string iconID, string statusBarText, Shortcut shortcut, string enableState, string visibilityState, string checkState, params string[] dataClasses)
		{
			m_FullName = FULLNAME_PREFIX_VIRTUAL + "/" + fullName;
			m_DefaultLabel = defaultLabel;
			m_MergeType = MenuItemMergeType.Undefined;
			m_MergeOrder = mergeOrder;
			m_Shortcut = shortcut;
			m_IconID = iconID;
			m_StatusBarText = statusBarText;
			m_EnableState = enableState;
			m_VisibilityState = visibilityState;
			m_CheckState = checkState;
			m_ActionParameter = null;
			m_DataClasses = dataClasses;
			m_ToolTipExpression = null;
			m_IsDefault = false;
		}

		public ContextMenuItemServiceProviderMethodAttribute(string fullName, string defaultLabel, int mergeOrder, string iconID, string statusBarText, Shortcut shortcut, string enableState, string visibilityState, string checkState, MenuItemMergeType mergeType, string actionParameter, string toolTipExpression, bool defaultAction, params string[] dataClasses)
		{

			m_FullName = FULLNAME_PREFIX_VIRTUAL + "/" + fullName;
			m_DefaultLabel = defaultLabel;

			m_MergeType = mergeType;
			m_MergeOrder = mergeOrder;
			m_Shortcut = shortcut;
			m_IconID = iconID;
			m_StatusBarText = statusBarText;
			m_EnableState = enableState;
			m_VisibilityState = visibilityState;
			m_ActionParameter = actionParameter;
			m_CheckState = checkState;

			m_DataClasses = dataClasses;
			m_ToolTipExpression = toolTipExpression;
			m_IsDefault = defaultAction;
		}

		#endregion

		#region Propereties

		public string FullName
		{
			get { return m_FullName; }
		}

		public string DefaultLabel
		{
			get { return m_DefaultLabel; }
		}

		public MenuItemMergeType MergeType
		{
			get { return m_MergeType; }
		}

		public int MergeOrder
		{
			get { return m_MergeOrder; }
		}

		public Shortcut Shortcut
		{
			get { return m_Shortcut; }
		}

		public string IconID
		{
			get { return m_IconID; }
		}

		public string StatusBarText
		{
			get { return m_StatusBarText; }
		}

		public string EnableState
		{
			get { return m_EnableState; }
		}

		public string VisibilityState
		{
			get { return m_VisibilityState; }
		}

		public string CheckState
		{
			get { return m_CheckState; }
		}

		public string ToolTipExpression
		{
			get { return m_ToolTipExpression; }
		}
		
		public bool IsDefault
		{
			get { return m_IsDefault; }
		}

		public string[] DataClasses
		{
			get { return m_DataClasses; }
		}
		#endregion

		#region Methods

		/// <summary>
		/// Rejects the method when its declaring type does not implement IDisposable, then checks
		/// the syntax of all menu item expressions.
		/// </summary>
		bool IRegisterable.Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			MethodInfo method = (MethodInfo)customAttributeProvider;

			Type disposableInterface = typeof(System.IDisposable);

			if (!disposableInterface.IsAssignableFrom(method.DeclaringType))
			{
				RegistrationHelper.LogErrorMessage(applicationPackageID, method.DeclaringType.Assembly.Location, "Registration of " + method.DeclaringType.FullName + "." + method.Name + " member failed because its declaring class doesn't inherit from " + disposableInterface.FullName + " interface.");
				return false;
			}


			string[] errMsg = null;

			if (!MainMenuElement.VerifyMenuItemExpressions(m_VisibilityState, m_EnableState, m_CheckState, m_ToolTipExpression, out errMsg))
			{
				// The error list may be null; then only the headline message is logged.
				if (errMsg != null)
				{
					RegistrationHelper.LogErrorMessage(applicationPackageID, method.DeclaringType.Assembly.Location, "Registration of " + method.DeclaringType.FullName + "." + method.Name + " member failed because of following syntax errors in menu item expression(s):", errMsg);
				}
				else
				{
					RegistrationHelper.LogErrorMessage(applicationPackageID, method.DeclaringType.Assembly.Location, "Registration of " + method.DeclaringType.FullName + "." + method.Name + " member failed because of following syntax errors in menu item expression(s):");
				}
				return false;
			}


			return true;
		}

		void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
			MethodInfo method = (MethodInfo)customAttributeProvider;

			string methodName = method.Name;
			// Only the short type name is registered, not the namespace-qualified one, despite the
			// variable name.
			string declaringTypeFullName = method.DeclaringType.Name;

			// Writes the shared "#virtual#" parent item first so that every virtual full name has
			// an owner; merge order -9999 puts it ahead of normal items, and its condition is
			// "False".
			new MainMenuItemElement(registry, applicationPackageID, FULLNAME_PREFIX_VIRTUAL, FULLNAME_PREFIX_VIRTUAL, MenuItemType.Virtual.ToString(),
			null, (-9999).ToString(), null, null, null,
			null, null, null,
			null, false.ToString(), null, null, null);




			// Merge type and shortcut are written only when set; Undefined and Shortcut.None
			// become null.
			new MainMenuItemElement(registry, applicationPackageID, m_FullName, m_DefaultLabel, MenuItemType.Virtual.ToString(),
					(m_MergeType != MenuItemMergeType.Undefined) ? m_MergeType.ToString() : null, m_MergeOrder.ToString(),
					(m_Shortcut != System.Windows.Forms.Shortcut.None) ? m_Shortcut.ToString() : null, m_IconID, m_StatusBarText,
					ACTION_TYPE, declaringTypeFullName, methodName,
					m_EnableState, m_VisibilityState, m_CheckState, m_ActionParameter, m_ToolTipExpression);

			// One context menu entry is written for each data class; an empty list leaves the item
			// reachable from no context menu.
			foreach (string dataClass in m_DataClasses)
			{
				// The default flag is written only when true, otherwise null.
				new ContextMenuItemElement(registry, applicationPackageID, dataClass, m_FullName, m_MergeOrder.ToString(), null, null,(m_IsDefault?m_IsDefault.ToString():null), revision.ToString());
			}
		}

		void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
		{
		}

		#endregion
	}

	#endregion
}
