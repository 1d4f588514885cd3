namespace ELDENIA.ADK.UI.Registration
{
  #region Using Directives

  using System;
  using System.Reflection;
  using System.Security.Cryptography;
  using ELDENIA.ADK.Revditor;
  using ELDENIA.ADK.UI.Properties;
  using ELDENIA.ADK.UI.Registration.Elements;

	#endregion

  /// <summary>
	/// Provides a means for menu items to be built using database information rather than being push-built
  /// by code alone.  The user can edit button properties, shortcuts, etc. as needed.
	/// </summary>
	[AttributeUsage(AttributeTargets.Method, AllowMultiple = true)]
  public class MenuItemServiceProviderMethodAttribute : Attribute, IRegisterable
  {
    #region Private Constants

    private const string ACTION_TYPE = "ServiceProvider";

    #endregion

    #region Instance Variables

    private string m_FullName;
    private string m_DefaultLabel;
    private System.Windows.Forms.Shortcut m_Shortcut;
    private MenuItemMergeType m_MergeType;
    private int m_MergeOrder;
    private string m_IconID;
    private string m_StatusBarText;
		private string m_EnableState;
		private string m_VisibilityState;
    private string m_CheckState;
    private string m_ActionParameter;
		private string m_ToolTipExpression;

    #endregion

    #region Constructors

    /// <summary>
    /// Initializes a new instance of the <see cref="MenuItemServiceProviderMethodAttribute"/> class.
    /// </summary>
    /// <param name="fullName">Full name.</param>
    /// <param name="defaultLabel">Default label.</param>
    /// <param name="mergeOrder">Merge order.</param>
    /// <param name="iconID">Icon ID.</param>
    /// <param name="statusBarText">Status bar text.</param>
    /// <param name="shortcut">Shortcut.</param>
    public MenuItemServiceProviderMethodAttribute(string fullName, string defaultLabel, int mergeOrder, string iconID, string statusBarText, System.Windows.Forms.Shortcut shortcut)
    {
      m_FullName = fullName;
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
      m_ToolTipExpression = null;
    }

		 /// <summary>
		/// Initializes a new instance of the <see cref="MenuItemServiceProviderMethodAttribute"/> class.
		/// </summary>
		/// <param name="fullName">Full name.</param>
		/// <param name="defaultLabel">Default label.</param>
		/// <param name="mergeOrder">Merge order.</param>
		/// <param name="iconID">Icon ID.</param>
		/// <param name="statusBarText">Status bar text.</param>
		/// <param name="shortcut">Shortcut.</param>
    /// <param name="enableState">Enable expression.</param>
		/// <param name="visibilityState">Visibility expression.</param>
		/// <param name="checkState">Check expression.</param>
    public MenuItemServiceProviderMethodAttribute(string fullName, string defaultLabel, int mergeOrder, string iconID, string statusBarText, System.Windows.Forms.Shortcut shortcut, string enableState, string visibilityState, string checkState)
    {
      m_FullName = fullName;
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
      m_ToolTipExpression = null;
    }

    /// <summary>
    /// Initializes a new instance of the <see cref="MenuItemServiceProviderMethodAttribute"/> class.
    /// </summary>
    /// <param name="fullName">Full name.</param>
    /// <param name="defaultLabel">Default label.</param>
    /// <param name="mergeOrder">Merge order.</param>
    /// <param name="iconID">Icon ID.</param>
    /// <param name="statusBarText">Status bar text.</param>
    /// <param name="shortcut">Shortcut.</param>
    /// <param name="enableState">Enable expression.</param>
    /// <param name="visibilityState">Visibility expression.</param>
    /// <param name="checkState">Check expression.</param>
    /// <param name="mergeType">Merge type.</param>
    /// <param name="actionParameter">Action parameter.</param>
    /// <param name="toolTipExpression">Tool Tip expression.</param>
    public MenuItemServiceProviderMethodAttribute(string fullName, string defaultLabel, int mergeOrder, string iconID, string statusBarText, System.Windows.Forms.Shortcut shortcut, string enableState, string visibilityState, string checkState, 
      MenuItemMergeType mergeType, string actionParameter, string toolTipExpression)
    {
			m_FullName = fullName;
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
			m_ToolTipExpression = toolTipExpression;
    }

    /// <summary>
    /// Initializes a new instance with a merge type and no action parameter or tool tip expression.
    /// </summary>
    public MenuItemServiceProviderMethodAttribute(string fullName, string defaultLabel, int mergeOrder, string iconID, string statusBarText, System.Windows.Forms.Shortcut shortcut, string enableState, string visibilityState, string checkState, 
      MenuItemMergeType mergeType)
      : this(fullName, defaultLabel, mergeOrder, iconID, statusBarText, shortcut, enableState, visibilityState, checkState, mergeType, null, null)
    {
    }


    #endregion

    #region Public Property Members

    /// <summary>
    /// Gets the full name.
    /// </summary>
    /// <value>The full name.</value>
    public string FullName
    {
      get { return m_FullName; }
    }
    
    /// <summary>
    /// Gets the default label.
    /// </summary>
    /// <value>The default label.</value>
    public string DefaultLabel
    {
      get { return m_DefaultLabel; }
    }

    /// <summary>
    /// Gets the type of the merge.
    /// </summary>
    /// <value>The type of the merge.</value>
    public MenuItemMergeType MergeType
    {
      get { return m_MergeType; }
    }

    /// <summary>
    /// Gets the merge order.
    /// </summary>
    /// <value>The merge order.</value>
    public int MergeOrder
    {
      get { return m_MergeOrder; }
    }

    /// <summary>
    /// Gets the shortcut.
    /// </summary>
    /// <value>The shortcut.</value>
    public System.Windows.Forms.Shortcut Shortcut
    {
      get { return m_Shortcut; }
    }

    /// <summary>
    /// Gets the icon ID.
    /// </summary>
    /// <value>The icon ID.</value>
    public string IconID
    {
      get { return m_IconID; }
    }

    /// <summary>
    /// Gets the status bar text.
    /// </summary>
    /// <value>The status bar text.</value>
    public string StatusBarText
    {
      get { return m_StatusBarText; }
    }

    /// <summary>
    /// Gets the enable state.
    /// </summary>
    /// <value>The enable state.</value>
    public string EnableState
		{
      get { return m_EnableState; }
		}

    /// <summary>
    /// Gets the visibility state.
    /// </summary>
    /// <value>The visibility state.</value>
		public string VisibilityState
		{
      get { return m_VisibilityState; }
		}

    /// <summary>
    /// Gets the check state.
    /// </summary>
    /// <value>The check state.</value>
    public string CheckState
    {
      get { return m_CheckState; }
    }

    /// <summary>
    /// Gets the tool tip expression.
    /// </summary>
    /// <value>The tool tip expression.</value>
    public string ToolTipExpression
    {
      get { return m_ToolTipExpression; }
    }

    #endregion


    #region IRegisterable Members

		/// <summary>
		/// Verifies this instance.
		/// </summary>
		/// <param name="registry">Registry.</param>
		/// <param name="applicationPackageID">Application package ID.</param>
		/// <param name="customAttributeProviderType">Custom attribute provider type.</param>
		/// <param name="customAttributeProvider">Custom attribute provider.</param>
		/// <returns>True if the decorated method can be registered; otherwise false.</returns>
		bool IRegisterable.Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
    {
      MethodInfo methodInfo = (MethodInfo)customAttributeProvider;

			// Handlers must be disposable, because the factory disposes of them after use.
			Type disposableType = typeof(IDisposable);
			// Must implement in order to make use of factory..
			if (!disposableType.IsAssignableFrom(methodInfo.DeclaringType))
      {
        RegistrationHelper.LogErrorMessage(applicationPackageID, methodInfo.DeclaringType.Assembly.Location, 
					string.Format("Registration of {0}.{1} member failed because its declaring class doesn't inherit from {2} interface.", methodInfo.DeclaringType.FullName, methodInfo.Name, disposableType.FullName));
        return false;
      }

			// Verify the syntax of Tool Tip expression
			string[] exceptions = null;
			// Any syntax error in the visibility, enable, check or tooltip expressions prevents
			// this item from being registered.
			if (!Elements.MainMenuElement.VerifyMenuItemExpressions(VisibilityState, EnableState, CheckState, ToolTipExpression, out exceptions))
			{
				if (exceptions != null)
				  RegistrationHelper.LogErrorMessage(applicationPackageID, methodInfo.DeclaringType.Assembly.Location, 
						string.Format("Registration of {0}.{1} member failed because of following syntax errors in menu item expression(s):", methodInfo.DeclaringType.FullName, methodInfo.Name), exceptions);
				else
					RegistrationHelper.LogErrorMessage(applicationPackageID, methodInfo.DeclaringType.Assembly.Location, 
						string.Format("Registration of {0}.{1} member failed because of following syntax errors in menu item expression(s):", methodInfo.DeclaringType.FullName, methodInfo.Name));
				return false;
			}

      return true;
    }

    /// <summary>
    /// Registers this instance.
    /// </summary>
    /// <param name="registry">Registry.</param>
    /// <param name="applicationPackageID">Application package ID.</param>
		/// <param name="revision">The registration revision specified in the Application Package(s) configuring this element.</param>
    /// <param name="customAttributeProviderType">Custom attribute provider type.</param>
    /// <param name="customAttributeProvider">Custom attribute provider.</param>
    void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
    {
      MethodInfo methodInfo = (MethodInfo)customAttributeProvider;

      string sRef = methodInfo.Name;
      // Only the short type name is stored here, without a namespace or assembly path, unlike the
      // document management variant.
      string sClass = methodInfo.DeclaringType.Name;


      // Create the element in mainmenu
			Elements.MainMenuItemElement mainElement = new Elements.MainMenuItemElement(
        registry,
        applicationPackageID,
        m_FullName,
        m_DefaultLabel,
				null, // id
				(this.MergeType != MenuItemMergeType.Undefined ? this.MergeType.ToString() : null),
        this.MergeOrder.ToString(),
        (this.Shortcut != System.Windows.Forms.Shortcut.None ? this.Shortcut.ToString() : null),
        this.IconID,
        this.StatusBarText,
        MenuItemServiceProviderMethodAttribute.ACTION_TYPE, 
        sClass, 
        sRef,
        this.EnableState,
        this.VisibilityState,
        this.CheckState,
        m_ActionParameter,
        this.ToolTipExpression);
    }

    /// <summary>
    /// We should not remove anything (from user's machine. Do nothing here.
    /// </summary>
    /// <param name="registry"></param>
    /// <param name="applicationPackageID">The application package id.</param>
		/// <param name="revision">The registration revision specified in the Application Package(s) configuring this element.</param>
    /// <param name="customAttributeProviderType"></param>
    /// <param name="customAttributeProvider"></param>
    void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
    {
        // Do nothing!
    }

    #endregion
  }
}
