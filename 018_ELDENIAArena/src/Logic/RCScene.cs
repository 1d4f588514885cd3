using ELDENIA.ADK.UI.RenderClasses;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.BusinessClasses;

namespace ELDENIA.Arena.Logic
{
    /// <summary>
    /// Tree render class for scene nodes.
    /// </summary>
    public class RCScene : RCBase
    {
        #region Constructors

        public RCScene(BCExplorerBase BusinessClass, IconDisplayFormat iconFormat, bool WithUpdateNode, object context)
            : base(BusinessClass, iconFormat, WithUpdateNode, context)
        {
        }

        /// Gets a value indicating whether expansion on double click of the Rendered Node occurs.
        #endregion Constructors
        public override bool ExpandOnDoubleClick
        {
            get
            {
                return false;
            }
        }
    }
}
