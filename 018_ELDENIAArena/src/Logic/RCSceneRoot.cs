/*
 * Render class for the scene root tree node that passes selection on to its business class.
 */
namespace ELDENIA.Arena.Logic
{
    using ELDENIA.ADK.UI.BusinessClasses;
    using ELDENIA.ADK.UI.RenderClasses;
    using ELDENIA.ADK.UI;

    public class RCSceneRoot : RCBase
    {
        public RCSceneRoot(BCSceneRoot BusinessClass, IconDisplayFormat iconFormat, bool WithUpdateNode, object context) : base(BusinessClass, iconFormat, WithUpdateNode, context)
        {
        }

        /// <summary>
        /// The cast holds because the constructor only accepts a BCSceneRoot.
        /// </summary>
        protected override void OnSelected()
        {
            ((BCSceneRoot) this.SCReference).Select();
        }
    }
}
