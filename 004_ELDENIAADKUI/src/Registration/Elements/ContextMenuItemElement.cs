namespace ELDENIA.ADK.UI.Registration.Elements
{
  #region Using Directives

  using System;
  using System.Security.Cryptography;
	using ELDENIA.ADK;
	using ELDENIA.ADK.Revditor;
	using ELDENIA.ADK.UI.Properties;

  #endregion

  /// <summary>
	/// Represents menuItem XML element of a context menu.
  /// </summary>
  public class ContextMenuItemElement : ContextMenuElement
  {
		#region private constants

		/// <summary>
		/// Separators all share this reference, so their match also needs the order value.
		/// </summary>
		private const string SEPARATOR_ID = "-1";
    private const string NODE_NAME = "menuItem";

		#endregion

    private int m_Order;

    /// <summary>
    /// Initializes a new instance of the <see cref="ContextMenuItemElement"/> class.
    /// </summary>
    /// <param name="oRegistry">Registry.</param>
    /// <param name="sPackageID">Package ID.</param>
    /// <param name="sDataClass">Data class.</param>
    /// <param name="sReference">Reference.</param>
    /// <param name="sOrder">Order.</param>
    /// <param name="sItemType">Item type.</param>
    /// <param name="sVisibilityState">Visibility state.</param>
    /// <param name="sDefault">Default.</param>
    /// <param name="sRevision">Revision.</param>
    public ContextMenuItemElement(Registry oRegistry, string sPackageID, string sDataClass, string sReference, string sOrder,
      string sItemType, string sVisibilityState, string sDefault, string sRevision) : base(oRegistry, sPackageID, sDataClass)
		{
      m_NodeName = NODE_NAME;

			// The order must be an integer string; Convert.ToInt32 throws an exception for any
			// other text.
			m_Order = System.Convert.ToInt32(sOrder);

			string sXPath = "";
			if (sReference == SEPARATOR_ID)//could be multiple separators so see if we can't match on order as well
				sXPath = "menuItem[@reference='" + sReference + "' and ./@order='" + sOrder + "']";
			else
				sXPath = "menuItem[@reference='" + sReference + "']";

      // Attributes are written only when RestoreNode reports an update; an older revision leaves
      // the existing node untouched.
      if (RestoreNode(sXPath, sRevision))
			{
				m_Node.Attributes.AddAttribute("reference", sReference);
				m_Node.Attributes.AddAttribute("order", sOrder);
				if (sItemType != null)
					m_Node.Attributes.AddAttribute("itemType", sItemType);
				if (sVisibilityState != null)
					m_Node.Attributes.AddAttribute("visibilityState", sVisibilityState);
				if (sDefault != null)
					m_Node.Attributes.AddAttribute("default", sDefault);
			}
		}

    /// <summary>
    /// Restores the node.
    /// </summary>
    /// <param name="sXPath">X path.</param>
    /// <param name="sRevision">Revision.</param>
    /// <returns><see cref="System.Boolean"/> instance.</returns>
    protected override bool RestoreNode(string sXPath, string sRevision)
    {
      bool updated = true;

      // Attempt to locate the node...
      CRegistryNode oExistingNode = m_Node.SelectSingleNode(sXPath);

      if(null == oExistingNode) 
      {
        // Null, so add it...
        CRegistryNode refNode = FindReferenceNode(m_Node.SelectNodes(NodeName + "[@order]"), "order", this.m_Order);
        m_Node = m_Node.InsertBefore(NodeName, refNode);

        if(null != sRevision)
				  m_Node.Attributes.AddAttribute("revision",sRevision);
      }
      else
      {
        // We have a match, so we use that node...
        m_Node = oExistingNode;

        // Bypass if the newer revision is already installed..
        long newRevisionNumber = RegistrationHelper.ParseRevisionNumber(sRevision);
        long oldRevisionNumber = RegistrationHelper.ParseRevisionNumber(oExistingNode.Attributes["revision"]);
        if(newRevisionNumber >= oldRevisionNumber)
        {
          CRegistryNode oParentNode = oExistingNode.ParentNode;

          // An existing item without an order counts as -1, so it is always moved when a new order
          // is given.
          int order = oExistingNode.Attributes["order"] != null ? Convert.ToInt32(oExistingNode.Attributes["order"]) : -1;
          if(order != this.m_Order) 
          {
            // we need to move it...
            CRegistryNode refNode = FindReferenceNode(oParentNode.SelectNodes(NodeName + "[@order]"), "order", this.m_Order);
            if(refNode != null)
            {
              // The node is detached first and then reinserted at its new place, so it is not
              // duplicated.
              CRegistryNode oNewParentNode = oParentNode.RemoveRegistryNode(oExistingNode);
              m_Node = oParentNode.InsertBefore(oNewParentNode, refNode);
            }
          }

          // All old attributes are cleared so that values the new registration omits do not
          // survive; the caller rewrites them.
          m_Node.Attributes.ClearAttributes();

          if(null != sRevision)
            m_Node.Attributes.AddAttribute("revision", sRevision);
        }
        else
        {
          // Don't perform an update..
          updated = false;
        }
      }

      return updated;
    }
  }
}
