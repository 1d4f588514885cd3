namespace ELDENIA.ADK.UI.Registration.Elements
{
  #region Using Directives

  using System.Security.Cryptography;
	using ELDENIA.ADK;
	using ELDENIA.ADK.Revditor;
	using ELDENIA.ADK.UI.Properties;

  #endregion

  /// <summary>
	/// Represents contextMenus XML element.
  /// </summary>
  public class ContextMenusElement : PackageElement
  {
    #region private constants

    private const string NODE_NAME = "contextMenus";

    #endregion

    /// <summary>
    /// Initializes a new instance of the <see cref="ContextMenusElement"/> class.
    /// </summary>
    /// <param name="oRegistry">Registry.</param>
    /// <param name="sPackageID">Package ID.</param>
    public ContextMenusElement(Registry oRegistry, string sPackageID) : base(oRegistry, sPackageID)
		{
      // Setting the node name before RestoreNode makes RestoreNode work on the contextMenus
      // element.
      m_NodeName = NODE_NAME;

			RestoreNode();
		}
  }
}
