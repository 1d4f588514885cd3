/*
 * A LabelControl whose context menu is built by the base class, then has its copy-all item
 * relabelled for copying the views config as an image.
 */
using System.Windows.Forms;

namespace ELDENIA.Arena.UI.Visualization
{
    public class EmptyControl : LabelControl
    {
        public EmptyControl()
            : base()
        { }

        protected override void InitializeContextMenu(ContextMenuStrip menuStrip)
        {
            base.InitializeContextMenu(menuStrip);
            copyAllToClipboardToolStripMenuItem.Text = "Copy Views Config to Clipboard as Image";
        }
    }
}
