using System;
using System.Drawing;
using System.Windows.Forms;
using ELDENIA.ADK.UI.BusinessClasses;
using ELDENIA.Arena.Logic;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// A control shown in a layout panel, with its properties, the name and icon the explorer shows
    /// for it, and a context menu that copies the whole layout to the clipboard as an image.
    /// </summary>
    public class LayoutControl : UserControl
    {
        private LayoutControlProperties m_properties;
        private string m_displayName;
        private string m_iconKey;
        protected ToolStripMenuItem copyAllToClipboardToolStripMenuItem;

        public LayoutControl()
        {
            ContextMenuStrip menu = new ContextMenuStrip();
            InitializeContextMenu(menu);
            ContextMenuStrip = menu;
        }

        public LayoutControlProperties Properties
        {
            get { return m_properties; }
        }

        protected void InitProperties(LayoutControlProperties properties)
        {
            m_properties = properties;
        }

        public string DisplayName
        {
            get { return m_displayName; }
            set { m_displayName = value; }
        }

        public string IconKey
        {
            get { return m_iconKey; }
            set { m_iconKey = value; }
        }

        /// <summary>
        /// The panel that holds the control.
        /// </summary>
        public LayoutPanel ParentPanel
        {
            get { return Parent as LayoutPanel; }
        }

        protected virtual void InitializeContextMenu(ContextMenuStrip menuStrip)
        {
            copyAllToClipboardToolStripMenuItem = new ToolStripMenuItem("Copy to Clipboard as Image");
            copyAllToClipboardToolStripMenuItem.Click += delegate { CopyAllToClipboard(); };
            menuStrip.Items.Add(copyAllToClipboardToolStripMenuItem);
        }

        private void CopyAllToClipboard()
        {
            Control root = this;
            while (root.Parent is LayoutPanel)
                root = root.Parent;
            using (Bitmap image = new Bitmap(Math.Max(1, root.Width), Math.Max(1, root.Height)))
            {
                root.DrawToBitmap(image, new Rectangle(0, 0, image.Width, image.Height));
                Clipboard.SetImage(image);
            }
        }

        /// <summary>
        /// Called after the layout around the control changed.
        /// </summary>
        public virtual void ResetLayout()
        {
        }

        /// <summary>
        /// Called when the control was just put into a panel by the user.
        /// </summary>
        public virtual void InitNewControl()
        {
        }

        /// <summary>
        /// The explorer node of the control: the node of its panel.
        /// </summary>
        public BCExplorerBase GetBusinessClass()
        {
            return new BCLayoutPanel(new VDCLayoutPanel(ParentPanel));
        }
    }
}
