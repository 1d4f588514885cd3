/*
 * Wraps a TabControlCoreInternal tab strip together with a small panel of three buttons: scroll
 * tabs left, scroll tabs right, and close the active tab. Tab operations, most properties and
 * several events pass straight through to the inner strip, and the button panel is repainted after
 * the tab set changes. Holding a scroll button repeats the shift: one shift happens at once, then
 * a timer repeats it after 700 ms and every 70 ms after that. checkButtons keeps the buttons'
 * enabled state and images in step with the strip's scroll position whenever the strip reports an
 * item action or this control is resized.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;

namespace ComCtrlsNet
{
    public class TabControlCore : Control
    {
        /// <summary>
        /// Milliseconds before the first auto-repeat of a held scroll button. BUTTONS_INTERVAL is
        /// the delay between later repeats.
        /// </summary>
        private const double BUTTONS_FIRST_INTERVAL = 700;
        private const double BUTTONS_INTERVAL = 70;

        /// <summary>
        /// panel1 is docked right and holds panel3, which holds the three buttons. TabsShrinking
        /// adds or removes panel1 as a whole.
        /// </summary>
        private Panel panel1;
        private Panel panel2;
        private Panel panel3;
        private System.ComponentModel.IContainer components;
        private ImageList imageList1;
        private Button button1;
        private Button button2;
        private Button button5;
        private TabControlCoreInternal tabCoreInternal;
        private TabsPositionType tabsPosition;
        private bool tabsShrinking;
        /// <summary>
        /// These are System.Timers timers; SynchronizingObject is set to this control, so Elapsed is
        /// marshalled to the UI thread.
        /// </summary>
        private System.Timers.Timer leftButtonTimer;
        private System.Timers.Timer rightButtonTimer;

        public TabControlCore()
            : this(TabsPositionType.Top)
        {
        }

        public TabControlCore(TabsPositionType tabsPosition)
        {
            try
            {
                this.tabsPosition = tabsPosition;
                tabsShrinking = false;
                SetStyle(ControlStyles.DoubleBuffer, true);
                SetStyle(ControlStyles.AllPaintingInWmPaint, true);
                SetStyle(ControlStyles.UserPaint, true);
                SetStyle(ControlStyles.Selectable, false);

                leftButtonTimer = new System.Timers.Timer();
                rightButtonTimer = new System.Timers.Timer();
                leftButtonTimer.SynchronizingObject = this;
                rightButtonTimer.SynchronizingObject = this;

                InitializeComponent();
                // Applied only after InitializeComponent, because the setter docks
                // tabCoreInternal, panel2 and panel3, which are created there.
                TabsPosition = this.tabsPosition;
                // Every item action in the strip rechecks which buttons can be used.
                TabCoreInternal.ItemActionPerformed += checkButtons; //enable or disable buttons
                TabCoreInternal.BackColor = panel3.BackColor = button1.BackColor = button2.BackColor = button5.BackColor = Color.FromArgb(245, 240, 230);
            }
            catch (Exception ex)
            {
                // Construction errors are only written to the console, and the control is still
                // created.
                Console.WriteLine(ex.Message);
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                    components = null;
                }
                if (tabCoreInternal != null)
                {
                    // Detached before the strip is disposed so it no longer calls back into this
                    // control.
                    tabCoreInternal.ItemActionPerformed -= checkButtons; //enable or disable buttons
                    tabCoreInternal.Dispose();
                    tabCoreInternal = null;
                }
                if (imageList1 != null)
                {
                    imageList1.Dispose();
                    imageList1 = null;
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.Resources.ResourceManager resources = new System.Resources.ResourceManager(typeof(TabControlCore));
            this.components = new System.ComponentModel.Container();
            this.tabCoreInternal = new TabControlCoreInternal();
            this.imageList1 = new System.Windows.Forms.ImageList(this.components);
            this.panel1 = new System.Windows.Forms.Panel();
            this.panel2 = new System.Windows.Forms.Panel();
            this.panel3 = new ButtonPanel(this);
            this.button5 = new NSButton();
            this.button2 = new NSButton();
            this.button1 = new NSButton();
            this.panel1.SuspendLayout();
            this.SuspendLayout();
            // 
            // tabCore
            // 
            this.tabCoreInternal.ActiveTabItem = -1;
            this.tabCoreInternal.BackColor = System.Drawing.SystemColors.Control;
            this.tabCoreInternal.FirstPadding = 4;
            this.tabCoreInternal.Name = "tabCore";
            this.tabCoreInternal.Padding = 0;
            this.tabCoreInternal.Size = new System.Drawing.Size(336, 22);
            this.tabCoreInternal.TabIndex = 0;
            // 
            // imageList1
            // 
            this.imageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit;
            this.imageList1.ImageSize = new System.Drawing.Size(16, 16);
            this.imageList1.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("imageList1.ImageStream")));
            this.imageList1.TransparentColor = System.Drawing.Color.White;
            // 
            // panel3
            // 
            this.panel3.BackColor = System.Drawing.SystemColors.Info;
            this.panel3.Controls.AddRange(new System.Windows.Forms.Control[] {
            this.button5,
            this.button2,
            this.button1});
            this.panel3.Name = "panel1";
            this.panel3.Size = new System.Drawing.Size(64, 22);
            this.panel3.TabIndex = 1;
            // 
            // panel1
            // 
            this.panel1.BackColor = System.Drawing.SystemColors.Control;
            this.panel1.Controls.AddRange(new System.Windows.Forms.Control[] {
            this.panel3});
            this.panel1.Dock = System.Windows.Forms.DockStyle.Right;
            this.panel1.Location = new System.Drawing.Point(336, 0);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(64, 24);
            this.panel1.TabIndex = 1;
            // 
            // button5
            // 
            this.button5.BackColor = System.Drawing.SystemColors.Info;
            this.button5.Enabled = false;
            this.button5.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
            this.button5.Image = ((System.Drawing.Image)(resources.GetObject("button5.Image")));
            this.button5.ImageIndex = 8;
            this.button5.ImageList = this.imageList1;
            this.button5.Location = new System.Drawing.Point(46, 3);
            this.button5.Name = "button5";
            this.button5.Size = new System.Drawing.Size(16, 16);
            this.button5.TabIndex = 4;
            this.button5.Click += new System.EventHandler(this.closeActive);
            // 
            // button2
            // 
            this.button2.BackColor = System.Drawing.SystemColors.Info;
            this.button2.Enabled = false;
            this.button2.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
            this.button2.Image = ((System.Drawing.Image)(resources.GetObject("button2.Image")));
            this.button2.ImageIndex = 3;
            this.button2.ImageList = this.imageList1;
            this.button2.Location = new System.Drawing.Point(24, 3);
            this.button2.Name = "button2";
            this.button2.Size = new System.Drawing.Size(16, 16);
            this.button2.TabIndex = 1;
            this.button2.MouseDown += new System.Windows.Forms.MouseEventHandler(this.shiftRightClickDown);
            this.button2.MouseUp += new System.Windows.Forms.MouseEventHandler(this.shiftRightClickUp);
            // 
            // button1
            // 
            this.button1.BackColor = System.Drawing.SystemColors.Info;
            this.button1.Enabled = false;
            this.button1.FlatStyle = System.Windows.Forms.FlatStyle.Popup;
            this.button1.Image = ((System.Drawing.Image)(resources.GetObject("button1.Image")));
            this.button1.ImageIndex = 1;
            this.button1.ImageList = this.imageList1;
            this.button1.Location = new System.Drawing.Point(2, 3);
            this.button1.Name = "button1";
            this.button1.Size = new System.Drawing.Size(16, 16);
            this.button1.TabIndex = 0;
            this.button1.MouseDown += new System.Windows.Forms.MouseEventHandler(this.shiftLeftClickDown);
            this.button1.MouseUp += new System.Windows.Forms.MouseEventHandler(this.shiftLeftClickUp);
            // 
            // TabControlEx
            // 
            this.BackColor = System.Drawing.SystemColors.Control;
            this.Controls.Add(this.tabCoreInternal);
            this.Controls.Add(this.panel1);
            this.Name = "TabControlEx";
            this.Size = new System.Drawing.Size(400, 24);
            this.panel1.ResumeLayout(false);
            this.ResumeLayout(false);
        }

        public TabsPositionType TabsPosition
        {
            get
            {
                return tabsPosition;
            }
            set
            {
                tabsPosition = value;
                // The inner strip keeps its own copy of the position, so both are set together.
                tabCoreInternal.tabsPosition = value;
                // Any other position value leaves docking unchanged.
                if (tabsPosition == TabsPositionType.Top)
                {
                    tabCoreInternal.Dock = DockStyle.Top;
                    panel3.Dock = DockStyle.Top;
                    panel2.Dock = DockStyle.Bottom;
                }
                else if (tabsPosition == TabsPositionType.Bottom)
                {
                    tabCoreInternal.Dock = DockStyle.Bottom;
                    panel3.Dock = DockStyle.Bottom;
                    panel2.Dock = DockStyle.Top;
                }
            }
        }
        public bool TabsShrinking
        {
            get
            {
                return tabsShrinking;
            }
            set
            {
                tabsShrinking = value;
                TabCoreInternal.tabsShrinking = value;
                // The Contains checks make repeated sets harmless: the button panel is removed
                // only if present and added only if missing.
                if (value && Controls.Contains(panel1))
                {
                    SuspendLayout();
                    Controls.Remove(panel1);
                    ResumeLayout(false);
                }
                else if (!value && !Controls.Contains(panel1))
                {
                    SuspendLayout();
                    Controls.Add(panel1);
                    ResumeLayout(false);
                }
            }
        }
        public bool ActiveBold
        {
            get
            {
                return TabCoreInternal.ActiveBold;
            }
            set
            {
                TabCoreInternal.ActiveBold = value;
            }
        }
        public TabControlCoreInternal TabCoreInternal
        {
            get
            {
                return tabCoreInternal;
            }
        }
        /// <summary>
        /// -1 means no tab is active, which is how closeActive treats it.
        /// </summary>
        public int ActiveTabItem
        {
            get
            {
                return TabCoreInternal.ActiveTabItem;
            }
            set
            {
                TabCoreInternal.ActiveTabItem = value;
            }
        }
        /// <summary>
        /// checkButtons treats index 0 as the first tab and the last index as the tab that can
        /// overflow on the right.
        /// </summary>
        public ControlCollection TabItems
        {
            get
            {
                return TabCoreInternal.Controls;
            }
        }
        /// <summary>
        /// Raised by the close button with the active index. Nothing in this class removes the tab,
        /// so removal is left to the handler.
        /// </summary>
        public event TabRemovedEventHandler TabItemRemoved;
        /// <summary>
        /// Handlers are attached to the inner strip, so mouse actions over the button panel do not
        /// raise them.
        /// </summary>
        public event MouseEventHandler MouseUp
        {
            add { TabCoreInternal.MouseUp += value; }
            remove { TabCoreInternal.MouseUp -= value; }
        }
        public event MouseEventHandler MouseDown
        {
            add { TabCoreInternal.MouseDown += value; }
            remove { TabCoreInternal.MouseDown -= value; }
        }
        public event MouseEventHandler MouseMove
        {
            add { TabCoreInternal.MouseMove += value; }
            remove { TabCoreInternal.MouseMove -= value; }
        }
        public event EventHandler DoubleClick
        {
            add { TabCoreInternal.DoubleClick += value; }
            remove { TabCoreInternal.DoubleClick -= value; }
        }
        public event TabChangedEventHandler SelectedTabItemChanged
        {
            add { TabCoreInternal.TabChanged += value; }
            remove { TabCoreInternal.TabChanged -= value; }
        }
        public event TabSwappingEventHandler TabSwapping
        {
            add { TabCoreInternal.TabSwapping += value; }
            remove { TabCoreInternal.TabSwapping -= value; }
        }
        public event TabSwappedEventHandler TabSwapped
        {
            add { TabCoreInternal.TabSwapped += value; }
            remove { TabCoreInternal.TabSwapped -= value; }
        }

        public void addTabItem(Bitmap bitmap, string text)
        {
            TabCoreInternal.addTabItem(bitmap, text);
            // The button panel is repainted after every change to the tab set except swaps.
            panel3.Invalidate();
        }
        public void addTabItem(Bitmap bitmap, Font font, string text)
        {
            TabCoreInternal.addTabItem(bitmap, font, text);
            panel3.Invalidate();
        }
        public void insertTabItem(int index, Bitmap bitmap, string text)
        {
            TabCoreInternal.insertTabItem(index, bitmap, text);
            panel3.Invalidate();
        }
        public void insertTabItem(int index, Bitmap bitmap, Font font, string text)
        {
            TabCoreInternal.insertTabItem(index, bitmap, font, text);
            panel3.Invalidate();
        }
        public void removeTabItem(int index)
        {
            TabCoreInternal.removeTabItem(index);
            panel3.Invalidate();
        }
        public void swapTabItems(int index1, int index2)
        {
            tabCoreInternal.swapTabItems(index1, index2);
        }

        private void shiftLeftClicked(object sender, EventArgs e)
        {
            TabCoreInternal.shiftLeft();
        }
        private void shiftRightClick(object sender, EventArgs e)
        {
            TabCoreInternal.shiftRight();
        }
        /// <summary>
        /// Shifts once immediately, then arms the timer with the longer first delay, which
        /// LeftOnTimedEvent shortens after the first repeat. For example, holding for one second
        /// gives the immediate shift, one at 700 ms and four more at 770, 840, 910 and 980 ms.
        /// </summary>
        private void shiftLeftClickDown(object sender, MouseEventArgs e)
        {
            TabCoreInternal.shiftLeft();
            leftButtonTimer.Elapsed += LeftOnTimedEvent;
            leftButtonTimer.Interval = BUTTONS_FIRST_INTERVAL;
            leftButtonTimer.Enabled = true;
        }
        private void shiftRightClickDown(object sender, MouseEventArgs e)
        {
            TabCoreInternal.shiftRight();
            rightButtonTimer.Elapsed += RightOnTimedEvent;
            rightButtonTimer.Interval = BUTTONS_FIRST_INTERVAL;
            rightButtonTimer.Enabled = true;
        }
        /// <summary>
        /// Releasing detaches the repeat handler, so later timer ticks no longer shift the tabs.
        /// </summary>
        private void shiftLeftClickUp(object sender, MouseEventArgs e)
        {
            leftButtonTimer.Elapsed -= LeftOnTimedEvent;
        }
        private void shiftRightClickUp(object sender, MouseEventArgs e)
        {
            rightButtonTimer.Elapsed -= RightOnTimedEvent;
        }
        private void LeftOnTimedEvent(Object source, System.Timers.ElapsedEventArgs e)
        {
            TabCoreInternal.shiftLeft();
            // After the first repeat, later ones come every 70 ms.
            leftButtonTimer.Interval = BUTTONS_INTERVAL;
        }
        private void RightOnTimedEvent(Object source, System.Timers.ElapsedEventArgs e)
        {
            TabCoreInternal.shiftRight();
            rightButtonTimer.Interval = BUTTONS_INTERVAL;
        }

        /// <summary>
        /// Left scrolling is offered while the first tab starts left of FirstPadding, meaning tabs
        /// are scrolled off the left. Right scrolling is offered while the last tab's right edge
        /// passes the strip's width. For example, with FirstPadding 4, a first tab at X = -30
        /// enables the left button. A last tab at X = 300 and 80 wide ends at 380, past a 336-wide
        /// strip, so the right button is enabled. Each button switches between an enabled and a
        /// disabled image index.
        /// </summary>
        private void checkButtons(object sender, EventArgs e)
        {
            if (TabCoreInternal.Controls.Count > 0)
            {
                Point p = TabCoreInternal.Controls[0].Location;
                if (p.X < TabCoreInternal.FirstPadding)
                {
                    button1.Enabled = true;
                    button1.ImageIndex = 0;
                }
                else
                {
                    button1.Enabled = false;
                    button1.ImageIndex = 1;
                    // When the left button becomes unusable, its repeat handler is also detached,
                    // so a held button stops shifting at the end.
                    leftButtonTimer.Elapsed -= LeftOnTimedEvent;
                }
                if (TabCoreInternal.Controls[TabCoreInternal.Controls.Count - 1].Location.X +
                    TabCoreInternal.Controls[TabCoreInternal.Controls.Count - 1].Width >
                    TabCoreInternal.Width)
                {
                    button2.Enabled = true;
                    button2.ImageIndex = 2;
                }
                else
                {
                    button2.Enabled = false;
                    button2.ImageIndex = 3;
                    rightButtonTimer.Elapsed -= RightOnTimedEvent;
                }
                // Close is available whenever there is at least one tab.
                button5.Enabled = true;
                button5.ImageIndex = 7;
            }
            else
            {
                // With no tabs all three buttons are disabled.
                button1.Enabled = false;
                button1.ImageIndex = 1;
                button2.Enabled = false;
                button2.ImageIndex = 3;
                button5.Enabled = false;
                button5.ImageIndex = 8;
            }
        }

        private void closeActive(object sender, EventArgs e)
        {
            int i = ActiveTabItem;
            // Nothing is raised when no tab is active (-1) or nobody listens.
            if (TabItemRemoved != null && i != -1)
                TabItemRemoved(i);
            panel3.Invalidate();
        }

        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);
            // A width change can make the last tab overflow or fit, so the buttons are rechecked.
            checkButtons(this, EventArgs.Empty);
        }
    }
}
