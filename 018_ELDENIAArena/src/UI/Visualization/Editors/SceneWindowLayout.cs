using System;
using ELDENIA.ADK.UI.Layouts;
using System.Windows.Forms;

namespace ELDENIA.Arena.UI.Visualization.Editors
{
    /// <summary>
    /// A layout class to store the splitter position of a scene window.
    /// </summary>
    public class SceneWindowLayout : ControlLayout
    {
        /// <summary>
        /// Creates a new instance of <see cref="SceneWindowLayout"/>.
        /// </summary>
        /// <param name="ctrl">An <see cref="SceneWindow"/>.</param>
        public SceneWindowLayout(SceneWindow ctrl)
            : base(ctrl)
        {
        }

        /// <summary>
        /// Store the splitter percentage of the scene window.
        /// </summary>
        /// <param name="layout">an instance of <see cref="Layout"/>.</param>
        public override void StoreLayout(Layout layout)
        {
            // The key combines the control name with a fixed suffix, so each scene window keeps
            // its own splitter value in a shared layout.
            LayoutItem layoutItem = new LayoutItem(m_control.Name + "_SPLITTER_PERCENTAGE",
                 ((SceneWindow)m_control).SceneViewManager.SplitterPercentage.ToString());
            layout.AddLayoutItem(layoutItem);
        }

        /// <summary>
        /// Restore the splitter percentage of the scene window.
        /// </summary>
        /// <param name="layout">an instance of <see cref="Layout"/>.</param>
        public override void RestoreLayout(Layout layout)
        {
            LayoutItem layoutItem = layout[m_control.Name + "_SPLITTER_PERCENTAGE"];
            // A layout saved without this item falls back to a 60 percent split. The stored text
            // must parse as an integer or Convert.ToInt32 throws.
            if (layoutItem != null)
            {
                ((SceneWindow)m_control).SceneViewManager.SplitterPercentage = Convert.ToInt32(layoutItem.Value);
            }
            else
            {
                ((SceneWindow)m_control).SceneViewManager.SplitterPercentage = 60;
            }
        }
    }
}
