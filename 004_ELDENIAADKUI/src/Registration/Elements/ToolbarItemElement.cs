using ELDENIA.ADK.UI;

namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// Represents a single toolbar item, which can
	/// contain references to commands, submenus or
	/// menu item element references (for running compatibility).
	/// </summary>
	public class ToolbarItemElement: ToolbarElement
	{
		#region Constants

		/// <summary>Separator ID</summary>
		private const string SEPARATOR_ID = "-1";

		/// <summary>Toolbar item node name</summary>
		private const string NODE_NAME = "toolbarItem";

		/// <summary>Trigger node name</summary>
		private const string NODE_TRIGGER = "trigger";

		#endregion Constants

		#region Instance members

		/// <summary>Order</summary>
		private int m_Order;

		#endregion Instance members

		#region Constructors

		/// <summary>
		/// Initializes a new instance of the <see cref="ToolbarItemElement"/> class.
		/// </summary>
		/// <param name="oRegistry">The o registry.</param>
		/// <param name="sPackageID">The so package ID.</param>
		/// <param name="sReference">The so reference.</param>
		/// <param name="sOrder">The so order.</param>
		/// <param name="sItemType">Type of the so item.</param>
		/// <param name="aTriggers">The a triggers.</param>
		/// <param name="editorID">The editor ID.</param>
		/// <param name="sRevision">The so revision.</param>
		public ToolbarItemElement(Registry oRegistry, string sPackageID, string sReference, string sOrder, string sItemType, string[] aTriggers, string editorID, string sRevision):
			base(oRegistry, sPackageID, editorID)
		{
			m_NodeName = NODE_NAME;

			// sOrder has to be an integer string, otherwise Convert throws. A null order becomes
			// 0.
			m_Order = System.Convert.ToInt32(sOrder);

			// Toolbar separator IDs are identificated by their reference together with their order, instead of only by reference as other toolbar item types
			string sPath = sReference == ToolbarItemElement.SEPARATOR_ID ? "toolbarItem[@reference='" + sReference + "' and ./@order='" + sOrder + "']" : "toolbarItem[@reference='" + sReference + "']";
			// A false result means the stored node has a newer revision, and in that case it is
			// left unmodified.
			if (RestoreNode(sPath, sRevision))
			{
				m_Node.Attributes.AddAttribute("reference", sReference);
				m_Node.Attributes.AddAttribute("itemType", sItemType);
				m_Node.Attributes.AddAttribute("order", sOrder);
				// Triggers are rewritten from scratch each time, so stale ones do not accumulate.
				m_Node.RemoveAllChildren();

				if (aTriggers != null)
				{
					foreach(string sTrigger in aTriggers)
					{
						CRegistryNode oTriggerNode = m_Node.AddRegistryNode(NODE_TRIGGER);
						oTriggerNode.Value = sTrigger;
					}
				}
			}
		}

        /// <summary>
        /// Initializes a new instance of the <see cref="ToolbarItemElement"/> class.
        /// </summary>
        /// <param name="oRegistry">The o registry.</param>
        /// <param name="sPackageID">The so package ID.</param>
        /// <param name="sAssemblyName">The assembly name.</param>
        /// <param name="sClassName">The class name.</param>
        /// <param name="sOrder">The so order.</param>
        /// <param name="sItemType">Type of the so item.</param>
        /// <param name="editorID">The editor ID.</param>
        /// <param name="sRevision">The so revision.</param>
        public ToolbarItemElement(Registry oRegistry, string sPackageID, string sAssemblyName, string sClassName, string sOrder, string sItemType, string editorID, string sRevision) :
            base(oRegistry, sPackageID, editorID)
        {
            m_NodeName = NODE_NAME;

            m_Order = System.Convert.ToInt32(sOrder);

            // Items defined by class are identified by the class and assembly pair, not by
            // reference.
            string sPath = string.Format("{0}[@{1}='{2}' and @{3}='{4}']", NODE_NAME, "class", sClassName, "assembly", sAssemblyName);
            if (RestoreNode(sPath, sRevision))
            {
                m_Node.Attributes.AddAttribute("assembly", sAssemblyName);
                m_Node.Attributes.AddAttribute("class", sClassName);
                m_Node.Attributes.AddAttribute("itemType", sItemType);
                m_Node.Attributes.AddAttribute("order", sOrder);
            }
        }
        #endregion Constructors

		#region Private methods

		/// <summary>
		/// Restores the node.
		/// </summary>
		/// <param name="sXPath">The so X path.</param>
		/// <param name="sRevision">The so revision.</param>
		protected override bool RestoreNode(string sXPath, string sRevision)
		{
			bool bRestored = true;
			CRegistryNode oReference;
			CRegistryNode oNode = m_Node.SelectSingleNode(sXPath);

			if (oNode == null)
			{
				// A new node is inserted in order position, before the reference that
				// FindReferenceNode returns for this order.
				oReference = this.FindReferenceNode(m_Node.SelectNodes(this.NodeName + "[@order]"), "order", m_Order);
				m_Node = m_Node.InsertBefore(this.NodeName, oReference);

				if (sRevision != null)
				{
					m_Node.Attributes.AddAttribute("revision", sRevision);
				}
			}
			else
			{
				m_Node = oNode;
				// Updates apply only when the incoming revision is at least the stored one. Equal
				// revisions re-apply.
				long lRev = RegistrationHelper.ParseRevisionNumber(sRevision);
				long lNodeRev = RegistrationHelper.ParseRevisionNumber(oNode.Attributes["revision"]);

				if (lRev >= lNodeRev)
				{
					CRegistryNode oParent = oNode.ParentNode;
					// A missing order attribute is treated as -1, so it always counts as a change.
					int iOrder = oNode.Attributes["order"] != null ? int.Parse(oNode.Attributes["order"]) : -1;

					if (iOrder != m_Order)
					{
						oReference = this.FindReferenceNode(oParent.SelectNodes(this.NodeName + "[@order]"), "order", m_Order);
						// With no reference node found, the existing node stays where it is even
						// though its order differs.
						if (oReference != null)
						{
							CRegistryNode oNewNode = oParent.RemoveRegistryNode(oNode);
							m_Node = oParent.InsertBefore(oNewNode, oReference);
						}
					}

					// All attributes are cleared so the constructor can write a fresh set. This
					// also drops the order attribute until it is re-added.
					m_Node.Attributes.ClearAttributes();
					if (sRevision != null)
					{
						m_Node.Attributes.AddAttribute("revision", sRevision);
					}
				}
				else
				{
					bRestored = false;
				}
			}

			return bRestored;
		}

		#endregion Private methods
	}
}
