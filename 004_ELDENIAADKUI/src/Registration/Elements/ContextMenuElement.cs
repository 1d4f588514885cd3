namespace ELDENIA.ADK.UI.Registration.Elements
{
  #region Using Directives

  using System.Security.Cryptography;
	using ELDENIA.ADK;
	using ELDENIA.ADK.Revditor;
	using ELDENIA.ADK.UI.Properties;

  #endregion

  /// <summary>
	/// Represents contextMenu XML element.
  /// </summary>
  public class ContextMenuElement : ContextMenusElement
  {
    #region private constants

    private const string NODE_NAME = "contextMenu";

    #endregion

    /// <summary>
    /// Initializes a new instance of the <see cref="ContextMenuElement"/> class.
    /// </summary>
    /// <param name="oRegistry">Registry.</param>
    /// <param name="sPackageID">Package ID.</param>
    /// <param name="sDataClass">Data class.</param>
    public ContextMenuElement(Registry oRegistry, string sPackageID, string sDataClass): base(oRegistry, sPackageID)
		{
      m_NodeName = NODE_NAME;

			// There is one context menu per data class, matched on its dataClass attribute.
			RestoreNode("contextMenu[@dataClass='" + sDataClass + "']");
			// The attribute is added after the restore, so a newly created node also carries its
			// data class.
			m_Node.Attributes.AddAttribute("dataClass", sDataClass);
		}
  }
}
