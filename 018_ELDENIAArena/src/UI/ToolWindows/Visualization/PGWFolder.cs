/*
 * Property-grid wrapper registered for two scene folder levels and for style class folders. Its
 * only property is the folder's name, read from the wrapped explorer business object, and it has
 * no setter. The base is always given true for the read-only flag.
 */
using ELDENIA.ADK.UI.ToolWindows;
using ELDENIA.Arena3D.Design;
using ELDENIA.DataStore.Common;
using ELDENIA.DataStore.Engine;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.Arena.Logic;
using ELDENIA.ADK.UI.Services;
using ELDENIA.ADK.UI.Registration;
using ELDENIA.ADK.UI.States;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
    [PropertyWrapperClassAttribute("ELDENIA.Arena.Logic.VDCSceneFolderL2")]
    [PropertyWrapperClassAttribute("ELDENIA.Arena.Logic.VDCSceneFolderL1")]
    [PropertyWrapperClassAttribute("ELDENIA.Arena.Logic.VDCStyleClassFolder")]
    [PGWResourceFile("ELDENIA.Arena.UI.Visualization.DataProperties.PGWFolder")]
    public class PGWFolder : PGWBase
    {
        public PGWFolder(BCExplorerBase bcObj, bool readOnly)
            : base(bcObj, true)
        {
        }

        public string Name
        {
            get
            {
                return ((BCExplorerBase)m_BCBaseObject).Name;
            }
        }
    }
}
