namespace ELDENIA.ADK.UI.Registration
{
  using System;
  using System.IO;
  using System.Reflection;
  using System.Security.Cryptography;

  using ELDENIA.ADK.Revditor;
  using ELDENIA.ADK.UI.Properties;
  using ELDENIA.ADK.UI.Registration.Elements;

  /// <summary>
  /// Attribute to generically add registry entries such as file types
  /// </summary>
  [AttributeUsage(AttributeTargets.Assembly)]
  public class RegistryEntryAttribute : Attribute, IRegisterable
  {
    #region variables
    /// <summary>
    /// The path is an expression that selects the target node from the registry root.
    /// </summary>
    private string m_path;
    /// <summary>
    /// A key starting with "@" names an attribute on the target node; any other key names a child
    /// node.
    /// </summary>
    private string m_key;
    private string m_value;
    private RegistryEntryAttributeAction m_action;
    #endregion 
    public RegistryEntryAttribute(string path, string key, string value, RegistryEntryAttributeAction action)
  {
      m_path = path;
      m_key = key;
      m_value = value;
      m_action = action;
    }

    public string Path
    {
      get { return m_path; }
    }
    public string Key
    {
      get { return m_key; }
    }
    public string Value
    {
      get { return m_value; }
    }
    public RegistryEntryAttributeAction Action
    {
      get { return m_action; }
    }
    #region IRegisterable Members
    /// <summary>
    /// Verifies that the registry path of this entry exists.
    /// </summary>
    /// <param name="registry"></param>
    /// <param name="applicationPackageID"></param>
    /// <param name="customAttributeProviderType"></param>
    /// <param name="customAttributeProvider"></param>
    /// <returns>True if the registry path exists; otherwise false.</returns>
    public bool Verify(Registry registry, string applicationPackageID, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
    {
      // Verification only checks that the path resolves; Register depends on that, because it uses
      // the node without a null check.
      CRegistryNode regNode = registry.SelectSingleNode(m_path);
      if(null != regNode)
        return true;

      return false;
    }

    /// <summary>
    /// Adds, updates or removes the registry entry below the registry path.
    /// </summary>
    /// <param name="registry"></param>
    /// <param name="applicationPackageID">The application package id.</param>
		/// <param name="revision">The registration revision specified in the Application Package(s) configuring this element.</param>
    /// <param name="customAttributeProviderType"></param>
    /// <param name="customAttributeProvider"></param>
    public void Register(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
    {
      //First find the path
      CRegistryNode regNode = registry.SelectSingleNode(m_path);

      // Add and Update behave the same way: both create the attribute or child when it is missing
      // and overwrite it otherwise.
      switch (m_action)
      {
        case RegistryEntryAttributeAction.Add : 
        {
          //is this a value attribute or a subnode
          if(m_key.Substring(0,1).Equals("@"))
          {
            //this is a value
            if(regNode.Attributes[m_key] == null)
              regNode.Attributes.AddAttribute(m_key,m_value);
            else
              regNode.Attributes[m_key] = m_value;
          }
          else
          {
            // Only the first child matching the key receives the value; other matches are left
            // unchanged.
            CRegistryNode keyNode = regNode.SelectSingleNode(m_key);
            if(keyNode == null)
            {
              keyNode = regNode.AddRegistryNode(m_key);
              keyNode.Value = m_value;
            }
            else
              keyNode.Value = m_value;
          }
          break;
        }
        case RegistryEntryAttributeAction.Update : 
        {
          //is this a value attribute or a subnode
          if(m_key.Substring(0,1).Equals("@"))
          {
            //this is a value
            if(regNode.Attributes[m_key] == null)
              regNode.Attributes.AddAttribute(m_key,m_value);
            else
              regNode.Attributes[m_key] = m_value;
          }
          else
          {
            CRegistryNode keyNode = regNode.SelectSingleNode(m_key);
            if(keyNode == null)
            {
              keyNode = regNode.AddRegistryNode(m_key);
              keyNode.Value = m_value;
            }
            else
              keyNode.Value = m_value;
          }
          break;
        }
        // Remove does nothing when the attribute or child is already absent.
        case RegistryEntryAttributeAction.Remove : 
        {
          //is this a value attribute or a subnode
          if(m_key.Substring(0,1).Equals("@"))
          {
            //this is a value
            if(regNode.Attributes[m_key] != null)
              regNode.Attributes.RemoveAttribute(m_key);
          }
          else
          {
            if(regNode.SelectSingleNode(m_key) != null)
              regNode.RemoveRegistryNode(m_key);
          }
          break;
        }
      }
    }

    /// <summary>
    /// Registry entries are left in place. Do nothing here.
    /// </summary>
    /// <param name="registry"></param>
    /// <param name="applicationPackageID">The application package id.</param>
		/// <param name="revision">The registration revision specified in the Application Package(s) configuring this element.</param>
    /// <param name="customAttributeProviderType"></param>
    /// <param name="customAttributeProvider"></param>
    public void Unregister(Registry registry, string applicationPackageID, string revision, AttributeTargets customAttributeProviderType, ICustomAttributeProvider customAttributeProvider)
    {
      // Do nothing!
    }

    #endregion
  }
}
