/*
 * Restores a package's toolWindows node and then its toolWindow child keyed by id; only when that
 * second restore with the revision returns true does it write each non-null value as an attribute.
 */
namespace ELDENIA.ADK.UI.Registration.Elements
{
	/// <summary>
	/// One tool window of a package under its toolWindows node, keyed by the instance id. Null
	/// values are not written.
	/// </summary>
	public class ToolWindowElement : PackageElement
	{
		private const string NODE_NAME = "toolWindows";
		private const string TOOLWINDOW_NODE_NAME = "toolWindow";

		public ToolWindowElement(Registry oRegistry, string sPackageID, string sID, string sAssembly, string sClass,
			string sAccessibility, string sIconID, string sShortcut, string sIsInclude, string sIsDefault,
			string sModeRestrictions, string sRevision, string sIsDevelopmentTool)
			: base(oRegistry, sPackageID)
		{
			m_NodeName = NODE_NAME;
			RestoreNode();

			m_NodeName = TOOLWINDOW_NODE_NAME;
			if (RestoreNode(TOOLWINDOW_NODE_NAME + "[@id='" + sID + "']", sRevision))
			{
				// Names and values pair by index, so both arrays must keep the same order and
				// length; for example, index 9 writes sIsDevelopmentTool as developmentTool.
				string[] names = { "id", "assembly", "class", "accessibility", "iconID", "shortcut", "include", "isDefault", "modeRestrictions", "developmentTool" };
				string[] values = { sID, sAssembly, sClass, sAccessibility, sIconID, sShortcut, sIsInclude, sIsDefault, sModeRestrictions, sIsDevelopmentTool };
				for (int i = 0; i < names.Length; i++)
					if (values[i] != null)
						m_Node.Attributes.AddAttribute(names[i], values[i]);
			}
		}
	}
}
