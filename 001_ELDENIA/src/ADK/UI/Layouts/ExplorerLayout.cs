/*
 * Saves an explorer tool window's layout into a Layout and restores it, keyed by the control's
 * runtime type name.
 */
using ELDENIA.ADK;
using ELDENIA.ADK.UI;
using ELDENIA.ADK.UI.ToolWindows;

namespace ELDENIA.ADK.UI.Layouts
{
    public class ExplorerLayout : ControlLayout
    {
        public ExplorerLayout(ExplorerToolWindowBase explorer)
            : base(explorer)
        {
        }

        public override void StoreLayout(Layout layout)
        {
            // Two explorers of the same runtime type would use the same key.
            LayoutItem item = new LayoutItem(m_control.GetType().Name,
                ((ExplorerToolWindowBase) m_control).GetExplorerLayout());
            layout.AddLayoutItem(item);
        }

        public override void RestoreLayout(Layout layout)
        {
            LayoutItem item = layout[m_control.GetType().Name];
            // With no stored item under that name, the window's current layout is left as is.
            if (item != null)
            {
                ((ExplorerToolWindowBase)m_control).SetExplorerLayout(item.Value);
            }
        }
    }
}
