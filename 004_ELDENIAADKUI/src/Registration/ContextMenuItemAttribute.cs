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
  /// Indicates that the decorating method is handling menu item(s) for one or more data classes. This attribute is used
  /// to automatically merge the decorating method with one or more context menu items defined on
  /// the registration element (See <see cref="ContextMenuItemElement"/>).
  /// </summary>
  [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
  public class ContextMenuItemAttribute : Attribute, IRegisterable
  {
		/// <summary>
		/// Each listed data class receives its own copy of the menu item.
		/// </summary>
		private string[] m_DataClasses;
		private string m_Reference;
		private int m_MergeOrder;
		private bool m_IsDefault;

    /// <summary>
    /// Initializes a new instance of the <see cref="ContextMenuItemAttribute"/> class.
    /// </summary>
    /// <param name="menuItemReference">Menu item reference.</param>
    /// <param name="mergeOrder">Merge order.</param>
    /// <param name="dataClasses">Data classes.</param>
    public ContextMenuItemAttribute(string menuItemReference, int mergeOrder, params string[] dataClasses) : this(menuItemReference, mergeOrder, false, dataClasses)
		{
		}

    /// <summary>
    /// Initializes a new instance of the <see cref="ContextMenuItemAttribute"/> class.
    /// </summary>
    /// <param name="menuItemReference">Menu item reference</param>
    /// <param name="mergeOrder">Merge order.</param>
    /// <param name="defaultAction">Default action.</param>
    /// <param name="dataClasses">Data classes.</param>
    public ContextMenuItemAttribute(string menuItemReference, int mergeOrder, bool defaultAction, params string[] dataClasses)
    {
			m_DataClasses = dataClasses;
			m_Reference = menuItemReference;
			m_MergeOrder = mergeOrder;
			// A default flag of false is stored as absent rather than as "False".
			m_IsDefault = defaultAction;
		}

    /// <summary>
    /// Gets the data classes.
    /// </summary>
    /// <value>The data classes.</value>
    public string[] DataClasses
		{
			get { return m_DataClasses; }
		}

    /// <summary>
    /// Gets the reference.
    /// </summary>
    /// <value>The reference.</value>
    public string Reference
		{
			get { return m_Reference; }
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
    /// Gets a value indicating whether this instance is default.
    /// </summary>
    /// <value><c>true</c> if this instance is default; otherwise, <c>false</c>.</value>
    public bool IsDefault
    {
      get { return m_IsDefault; }
    }

    /// <summary>
    /// Verifies this instance.
    /// </summary>
    /// <param name="registry">Registry.</param>
    /// <param name="applicationPackageID">Application package ID.</param>
    /// <param name="customAttributeProviderType">Custom attribute provider type.</param>
    /// <param name="customAttributeProvider">Custom attribute provider.</param>
    /// <returns>True if the attribute decorates an assembly; otherwise false.</returns>
    bool IRegisterable.Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
    {
			// Context menu items can only be assigned to an assembly..
			if (customAttributeProviderType == AttributeTargets.Assembly)
				return true;

      return false;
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
      // With no data classes given, nothing is registered.
      foreach (string dataClass in m_DataClasses)
			{
				// The merge order is used as the item's order, and the item type and visibility
				// state are left unset.
				Elements.ContextMenuItemElement itemElement = new Elements.ContextMenuItemElement(registry, applicationPackageID,
					dataClass, m_Reference, m_MergeOrder.ToString(), null, null, (m_IsDefault == true ? m_IsDefault.ToString() : null), revision.ToString());
			}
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

  }
}
