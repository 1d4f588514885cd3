/*
 * Two registration attributes turn declarations in a package into registry elements through the
 * IRegisterable methods Verify, Register and Unregister, each taking the registry and the
 * application package ID. MenuItemListAttribute marks a method that provides a menu item list:
 * Verify checks the method's declaring class, and Register writes a main menu element that points
 * back to that class and method. EditorToolbarItemAttribute is applied to the assembly and writes
 * a toolbar item element for an editor. Neither attribute's Unregister changes the registry.
 */
using System;
using System.Reflection;
using ELDENIA.ADK.UI.Registration.Elements;

namespace ELDENIA.ADK.UI.Registration
{
  /// <summary>
  /// Can only mark methods; the shorter constructor leaves the merge type Undefined and the icon ID
  /// null.
  /// </summary>
  [AttributeUsage(AttributeTargets.Method)]
  public class MenuItemListAttribute : Attribute, IRegisterable
  {
    /// <summary>
    /// Written as the action type of every menu element this attribute registers, next to the
    /// declaring class and method names that the action refers to.
    /// </summary>
    private const string ACTION_TYPE = "ServiceProvider";

    private string m_FullName;
    private string m_DefaultLabel;
    private MenuItemMergeType m_MergeType;
    private int m_MergeOrder;
    private string m_IconID;

    public MenuItemListAttribute(string fullName,
                                 string defaultLabel,
                                 int mergeOrder)
    {
      m_FullName = fullName;
      m_DefaultLabel = defaultLabel;
      // Undefined means no merge type was given; Register then passes null instead of an enum
      // name.
      m_MergeType = MenuItemMergeType.Undefined;
      m_MergeOrder = mergeOrder;
      m_IconID = null;
    }

    public MenuItemListAttribute(string fullName,
                                 string defaultLabel,
                                 int mergeOrder,
                                 MenuItemMergeType mergeType,
                                 string iconID
                                 )
    {
      m_FullName = fullName;
      m_DefaultLabel = defaultLabel;
      m_MergeType = mergeType;
      m_MergeOrder = mergeOrder;
      m_IconID = iconID;
    }

    #region Properties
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

    public string IconID
    {
      get { return m_IconID; }
    }
    #endregion


    #region IRegisterable Members

    /// <summary>
    /// The provider is cast to MethodInfo, which AttributeUsage makes valid. A method declared in a
    /// class implementing IDisposable passes; otherwise an error naming the type, method and
    /// assembly location is logged with an empty argument list and false is returned.
    /// </summary>
    bool IRegisterable.Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, System.Reflection.ICustomAttributeProvider customAttributeProvider)
    {
      MethodInfo mbinfo = (MethodInfo)customAttributeProvider;
      Type mbClassInterfaceType = typeof(System.IDisposable);

      //test declaring class implements IDisposable
      if (!mbClassInterfaceType.IsAssignableFrom(mbinfo.DeclaringType))
      {
        RegistrationHelper.LogErrorMessage(applicationPackageID, mbinfo.DeclaringType.Assembly.Location,
                                           "Registration of " + mbinfo.DeclaringType.FullName + "." + mbinfo.Name + " member failed because its declaring class doesn't inherit from " + mbClassInterfaceType.FullName + " interface.",
                                           new string[0]);
        return false;
      }
      return true;
    }

    void IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, System.Reflection.ICustomAttributeProvider customAttributeProvider)
    {
      MethodInfo mbinfo = (MethodInfo)customAttributeProvider;
      string mbMethodName = mbinfo.Name;
      // Only the short type name is stored, without namespace, so the registered action holds the
      // class name and method name separately.
      string mbInterfaceClassName = mbinfo.DeclaringType.Name;

      // The item type is the ItemList enum name and merge order 10 is stored as the string "10";
      // the remaining null arguments leave those element fields unset.
      new MainMenuItemElement(registry, applicationPackageID, m_FullName, m_DefaultLabel, MenuItemType.ItemList.ToString(),
                              (m_MergeType != MenuItemMergeType.Undefined) ? m_MergeType.ToString() : null,
                              m_MergeOrder.ToString(),
                              null, m_IconID, null, ACTION_TYPE,
                              mbInterfaceClassName, mbMethodName, null,
                              null, null, null, null);
    }

    void IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, System.AttributeTargets customAttributeProviderType, System.Reflection.ICustomAttributeProvider customAttributeProvider)
    {

    }

    #endregion
  }

}

namespace ELDENIA.ADK.UI.Registration
{
  /// <summary>
  /// Applied at assembly level with AllowMultiple, so one instance per toolbar item can be
  /// declared.
  /// </summary>
  [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
  public class EditorToolbarItemAttribute : Attribute, ELDENIA.ADK.UI.Registration.IRegisterable
  {
    private string m_Reference;
    private int m_MergeOrder;
    private ToolbarItemType m_ItemType;
    private string[] m_triggers;
    private string m_ContextEditorID;

    public EditorToolbarItemAttribute(string contextEditorID, string menuItemReference, int mergeOrder, params string[] triggers)
    {
      m_Reference = menuItemReference;
      m_MergeOrder = mergeOrder;
      // The constructor without a button type makes the item a push button.
      m_ItemType = ToolbarItemType.PushButton;
      // The params array is stored as passed; with no trigger arguments it is an empty array, not
      // null.
      m_triggers = triggers;
      m_ContextEditorID = contextEditorID;
    }

    public EditorToolbarItemAttribute(string contextEditorID, string menuItemReference, int mergeOrder, ToolbarItemType buttonType, params string[] triggers)
    {
      m_Reference = menuItemReference;
      m_MergeOrder = mergeOrder;
      m_ItemType = buttonType;
      m_triggers = triggers;
      m_ContextEditorID = contextEditorID;
    }

    #region Properties
    public string Reference
    {
      get { return m_Reference; }
    }

    public int MergeOrder
    {
      get { return m_MergeOrder; }
    }

    public ToolbarItemType ItemType
    {
      get { return m_ItemType; }
    }

    public string[] Triggers
    {
      get { return m_triggers; }
    }

    public string ContextEditorID
    {
      get { return m_ContextEditorID; }
    }
    #endregion

    #region IRegisterable Members

    /// <summary>
    /// Accepts every declaration without inspecting the provider.
    /// </summary>
    bool ELDENIA.ADK.UI.Registration.IRegisterable.Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, System.Reflection.ICustomAttributeProvider customAttributeProvider)
    {
      return true;
    }

    void ELDENIA.ADK.UI.Registration.IRegisterable.Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, System.Reflection.ICustomAttributeProvider customAttributeProvider)
    {
      // Unlike the menu item, the toolbar element receives the package revision, and the item type
      // and merge order are written as strings.
      new ToolbarItemElement(registry, applicationPackageID, m_Reference, m_MergeOrder.ToString(), m_ItemType.ToString(), m_triggers, m_ContextEditorID, revision);
    }

    void ELDENIA.ADK.UI.Registration.IRegisterable.Unregister(Registry registry, string applicationPackageID, string revision, System.AttributeTargets customAttributeProviderType, System.Reflection.ICustomAttributeProvider customAttributeProvider)
    {

    }
    #endregion
  }
}
