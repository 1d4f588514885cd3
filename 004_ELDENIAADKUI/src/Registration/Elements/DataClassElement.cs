namespace ELDENIA.ADK.UI.Registration.Elements
{
  #region Using Directives

  using System.Security.Cryptography;
  using ELDENIA.ADK;
  using ELDENIA.ADK.Revditor;
  using ELDENIA.ADK.UI.Properties;

  #endregion

  /// <summary>
	/// Represents dataClass XML element.
  /// </summary>
  public class DataClassElement : DataClassesElement
  {
    #region private constants

    private const string NODE_NAME = "dataClass";

    #endregion

    /// <summary>
    /// Initializes a new instance of the <see cref="DataClassElement"/> class.
    /// </summary>
    /// <param name="oRegistry">Registry.</param>
    /// <param name="sPackageID">Package ID.</param>
    /// <param name="sName">Name.</param>
    /// <param name="sVirtual">Virtual.</param>
    /// <param name="sRevision">Revision.</param>
    public DataClassElement(Registry oRegistry, string sPackageID, string sName, 
      string sVirtual, string sRevision) 
      : this(oRegistry, sPackageID, sName, null, null, null, null, sVirtual, sRevision)
    { 
    }

    /// <summary>
    /// Initializes a new instance of the <see cref="DataClassElement"/> class.
    /// </summary>
    /// <param name="oRegistry">Registry.</param>
    /// <param name="sPackageID">Package ID.</param>
    /// <param name="sName">Name.</param>
    /// <param name="sBusinessClass">Business class.</param>
    /// <param name="sServiceAssembly">Service assembly.</param>
    /// <param name="sRevision">Revision.</param>
    public DataClassElement(Registry oRegistry, string sPackageID, string sName, 
      string sBusinessClass, string sServiceAssembly, string sRevision) 
      : this(oRegistry, sPackageID, sName, sBusinessClass, sServiceAssembly, null, null, null, sRevision)
    { 
    }

    /// <summary>
    /// Initializes a new instance of the <see cref="DataClassElement"/> class.
    /// </summary>
    /// <param name="oRegistry">Registry.</param>
    /// <param name="sPackageID">Package ID.</param>
    /// <param name="sName">Name.</param>
    /// <param name="sBusinessClass">Business class.</param>
    /// <param name="sServiceAssembly">Service assembly.</param>
    /// <param name="sWrapperClass">Wrapper class.</param>
    /// <param name="sWrapperAssembly">Wrapper assembly.</param>
    /// <param name="sVirtual">Virtual.</param>
    /// <param name="sRevision">Revision.</param>
    public DataClassElement(Registry oRegistry, string sPackageID, string sName, string sBusinessClass, 
      string sServiceAssembly, string sWrapperClass, string sWrapperAssembly, 
      string sVirtual, string sRevision) 
      : base(oRegistry, sPackageID)
		{
      // The node name is set before any lookup so that NodeName and the inherited node handling
      // refer to a dataClass element rather than the parent element.
      m_NodeName = NODE_NAME;

      // Attempt to locate the node...
      CRegistryNode oDataClassNode = m_Node.SelectSingleNode("dataClass[@name='" + sName + "']");
      // A data class is matched by its name attribute alone, so registering the same name twice
      // reuses one node instead of adding a duplicate.
      if(null == oDataClassNode) 
      {
        // Not found, so we need to add it...
        m_Node = m_Node.AddRegistryNode(this.NodeName);
        m_Node.Attributes.AddAttribute("name", sName);
        // The business class pair is written only when both the assembly and the class are given;
        // otherwise both attributes are written as empty strings so that later updates can detect
        // the empty value.
        m_Node.Attributes.AddAttribute("BusinessClassAssembly", sServiceAssembly != null && sBusinessClass != null ? sServiceAssembly : "");
        m_Node.Attributes.AddAttribute("BusinessClass", sServiceAssembly != null && sBusinessClass != null ? sBusinessClass : "");
        if(null != sVirtual)
          m_Node.Attributes.AddAttribute("virtual", sVirtual);
        // The wrapper pair is added only when both parts are given, so a node never holds half of
        // a wrapper.
        if(null != sWrapperAssembly && null != sWrapperClass)
        {
          m_Node.Attributes.AddAttribute("propertyWrapperAssembly", sWrapperAssembly);
          m_Node.Attributes.AddAttribute("propertyWrapperClass", sWrapperClass);
        }
        m_Node.Attributes.AddAttribute("revision", sRevision);
      }
      else
      {
        // We have a name match, so we use that node...
        m_Node = oDataClassNode;
        long newRevisionNumber = RegistrationHelper.ParseRevisionNumber(sRevision);
        long oldRevisionNumber = RegistrationHelper.ParseRevisionNumber(oDataClassNode.Attributes["revision"]);
        bool doUpdate = false;
        // An equal revision still counts as an update, so re-registering the same revision
        // rewrites the values.
        if(newRevisionNumber >= oldRevisionNumber)
        {
          // This record is newer than or the same as the registered one, therefore update
          doUpdate = true;
          m_Node.Attributes["revision"] = sRevision;
        }

        if(null != sServiceAssembly && null != sBusinessClass)
        {
          // An older revision may still fill in a business class when none is registered yet, but
          // it never overwrites an existing one.
          if(doUpdate || string.IsNullOrEmpty(m_Node.Attributes["BusinessClassAssembly"]))
          {
            m_Node.Attributes["BusinessClassAssembly"] = sServiceAssembly;
            m_Node.Attributes["BusinessClass"] = sBusinessClass;
          }
        }

        if(null != sWrapperAssembly && null != sWrapperClass)
        {
          // The same rule applies to the wrapper: an older revision only fills in a missing
          // wrapper class.
          if(doUpdate || string.IsNullOrEmpty(m_Node.Attributes["propertyWrapperClass"]))
          {
            if(null != m_Node.Attributes["propertyWrapperAssembly"])
              m_Node.Attributes["propertyWrapperAssembly"] = sWrapperAssembly;
            else
              m_Node.Attributes.AddAttribute("propertyWrapperAssembly", sWrapperAssembly);

            if(null != m_Node.Attributes["propertyWrapperClass"])
              m_Node.Attributes["propertyWrapperClass"] = sWrapperClass;
            else
              m_Node.Attributes.AddAttribute("propertyWrapperClass", sWrapperClass);
          }
        }

        // The virtual flag follows the latest call regardless of revision: it is written when
        // given and removed when absent.
        if(null != sVirtual)
          m_Node.Attributes.AddAttribute("virtual", sVirtual);
        else
        {
          if(null != m_Node.Attributes["virtual"])
            m_Node.Attributes.RemoveAttribute("virtual");
        }
      }
    }
  }
}
