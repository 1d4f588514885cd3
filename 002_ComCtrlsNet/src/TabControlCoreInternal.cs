/*
 * Lays out a horizontal strip of TabControlCoreItem child controls in child-control order, from
 * leftOffset rightwards, with padding pixels between them. insertTabItem creates each item and
 * hooks its mouse, double-click and PropertyChanged events back into this control, and a property
 * change resizes that tab and may run layout again. Every layout pass goes through shiftItemsLeft,
 * which moves leftOffset, places each item, hides items that cross the margins and raises
 * ItemActionPerformed. A mouse down on a tab activates it and starts a drag that holds the pressed
 * item and a snapshot of tab rectangles. While that state is set, mouse moves swap tabs, and mouse
 * up or double-click clears it.
 */
using System;
using System.Collections;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace ComCtrlsNet
{
    /// <summary>
    /// Every child is cast to TabControlCoreItem throughout, so any other kind of child control
    /// would make those casts throw InvalidCastException.
    /// </summary>
    public class TabControlCoreInternal : Control
    {
        /// <summary>
        /// Owns the tooltip created in the constructor and is disposed along with the control.
        /// </summary>
        private Container components = null;
        /// <summary>
        /// Gap in pixels added after each tab's width during layout; starts at 0, so tabs touch by
        /// default.
        /// </summary>
        private int padding;
        /// <summary>
        /// Margin kept at both ends of the strip; a tab that starts left of it or ends past Width -
        /// firstPadding is hidden.
        /// </summary>
        private int firstPadding;
        /// <summary>
        /// Next x at which a tab would be placed; after a layout pass it equals the last tab's
        /// right edge plus padding, and insertTabItem appends there.
        /// </summary>
        private int freeXPosition;
        /// <summary>
        /// X of the first tab; it drops below firstPadding when the strip has been scrolled left.
        /// </summary>
        private int leftOffset;
        private Font defaultFont;

        /// <summary>
        /// Index into Controls of the active tab, or -1 when no tab is active.
        /// </summary>
        private int activeTabItem;
        /// <summary>
        /// Backing delegates for the public events below; the mouse and double-click ones carry
        /// events relayed from the tab items, not from the strip itself.
        /// </summary>
        private event TabChangedEventHandler tabChanged;
        private event MouseEventHandler tabCoreMouseUp;
        private event MouseEventHandler tabCoreMouseDown;
        private event MouseEventHandler tabCoreMouseMove;
        private event EventHandler tabCoreDoubleClick;
        private event EventHandler itemActionPerformed;
        private event TabSwappedEventHandler tabSwapped;
        public event TabSwappingEventHandler TabSwapping;


        /// <summary>
        /// Only affects painting: Bottom draws a line along the top edge when tabs exist.
        /// </summary>
        public TabsPositionType tabsPosition;
        /// <summary>
        /// When true, resizes and property changes squeeze tabs to fit through ShrinkTabs instead
        /// of scrolling the strip.
        /// </summary>
        public bool tabsShrinking;
        private bool activeBold;

        private ToolTip toolTip;
        /// <summary>
        /// Tab pressed by the mouse; it is non-null only between mouse down and the following mouse
        /// up or double-click.
        /// </summary>
        private TabControlCoreItem dragDropItem;
        private int dragDropItemIdx = -1;
        /// <summary>
        /// Bounds of every tab captured at mouse down, indexed like Controls; isInside reads widths
        /// from this snapshot while dragging.
        /// </summary>
        private ArrayList tabItemRectangles;
        #region constructors

        public TabControlCoreInternal()
            : this(TabsPositionType.Top)
        {
        }

        public TabControlCoreInternal(TabsPositionType tabsPosition)
        {

            try
            {
                components = new Container();
                toolTip = new ToolTip(components);
                this.tabsPosition = tabsPosition;
                this.tabsShrinking = false;
                this.activeBold = true;

                // Double buffering with all painting done in WM_PAINT avoids flicker while tabs
                // move; Selectable false keeps the strip from taking focus.
                this.SetStyle(ControlStyles.DoubleBuffer, true);
                this.SetStyle(ControlStyles.AllPaintingInWmPaint, true);
                this.SetStyle(ControlStyles.UserPaint, true);
                this.SetStyle(ControlStyles.Selectable, false);

                // The first tab is placed 4 pixels in from the left edge.
                freeXPosition = firstPadding = leftOffset = 4;
                padding = 0;

                defaultFont = new Font("Arial", 8);
                // No tab is active until the first insert, which makes the new tab active.
                activeTabItem = -1;
                this.InitializeComponent();
            }
            catch(System.Exception) 	
            {
                        
            }
            



        }

        /// <summary>
        /// Sets the default 200x22 size; insertTabItem gives every new tab the strip's current
        /// height.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            this.Size = new System.Drawing.Size(200, 22);
            this.Name = "TabControlCore";
            this.ResumeLayout(false);

        }

        /// <summary>
        /// The tooltip and the container are released only when managed resources are disposed;
        /// both fields are set to null so a repeated call skips them.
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

                if (toolTip != null)
                {
                    toolTip.Dispose();
                    toolTip = null;
                }
            }
            base.Dispose(disposing);
        }
        #endregion

        #region properties

        /// <summary>
        /// Paints nothing unless tabs sit at the bottom and at least one exists, in which case it
        /// draws a one-pixel black line across the top edge.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            if (this.tabsPosition == TabsPositionType.Bottom)
            {
                if (this.Controls.Count > 0)
                {
                    e.Graphics.DrawLine(new Pen(Color.Black, 1), 0, 0, this.Width, 0);
                }
            }
        }

        /// <summary>
        /// The setter deactivates the old tab, clamps the new index, then activates the new tab.
        /// Example: 3 tabs with tab 0 active, setting 5 deactivates tab 0 and leaves activeTabItem
        /// at -1 with no tab active. Assigning the current value does nothing. It never raises
        /// TabChanged; only clicked does that.
        /// </summary>
        public int ActiveTabItem
        {
            get
            {
                return activeTabItem;
            }
            set
            {
                if (activeTabItem != value)
                {
                    // The old index must still be valid in Controls, which is why removeTabItem
                    // clears the active tab before it removes the item.
                    if (activeTabItem != -1)
                    {
                        TabControlCoreItem previousItem = (TabControlCoreItem)Controls[activeTabItem];
                        previousItem.Active = false;
                    }

                    if (value < 0)
                    {
                        activeTabItem = -1;
                    }
                    else if (value >= this.Controls.Count)
                    {
                        activeTabItem = -1;
                    }
                    else
                    {
                        activeTabItem = value;
                    }

                    if (activeTabItem != -1)
                    {
                        // Here value equals activeTabItem, because out-of-range values were
                        // already turned into -1.
                        TabControlCoreItem currentItem = (TabControlCoreItem)Controls[value];
                        currentItem.Active = true;
                    }
                }
            }
        }

        /// <summary>
        /// FirstPadding and Padding only store the value; tabs keep their positions until the next
        /// layout pass.
        /// </summary>
        public int FirstPadding
        {
            get { return firstPadding; }
            set { this.firstPadding = value; }
        }
        /// <summary>
        /// Hides Control.Padding with a plain int gap between tabs.
        /// </summary>
        public new int Padding
        {
            get { return padding; }
            set { padding = value; }
        }

        /// <summary>
        /// Pushes the flag to every tab already in the strip.
        /// </summary>
        public bool ActiveBold
        {
            get { return activeBold; }
            set
            {
                this.activeBold = value;
                foreach (TabControlCoreItem item in this.Controls)
                {
                    item.ActiveBold = value;
                }
            }
        }
        #endregion

        #region events
        public event TabChangedEventHandler TabChanged
        {
            add { tabChanged += value; }
            remove { tabChanged -= value; }
        }

        /// <summary>
        /// These hide Control's mouse events. Subscribers get events raised on the tab items, so
        /// sender is the item and the coordinates are local to it.
        /// </summary>
        public new event MouseEventHandler MouseUp
        {
            add { tabCoreMouseUp += value; }
            remove { tabCoreMouseUp -= value; }
        }

        public new event MouseEventHandler MouseDown
        {
            add { tabCoreMouseDown += value; }
            remove { tabCoreMouseDown -= value; }
        }

        public new event MouseEventHandler MouseMove
        {
            add { tabCoreMouseMove += value; }
            remove { tabCoreMouseMove -= value; }
        }

        public new event EventHandler DoubleClick
        {
            add { tabCoreDoubleClick += value; }
            remove { tabCoreDoubleClick -= value; }
        }

        /// <summary>
        /// Raised at the end of every layout pass in shiftItemsLeft, with the strip as sender.
        /// </summary>
        public event EventHandler ItemActionPerformed
        {
            add { this.itemActionPerformed += value; }
            remove { this.itemActionPerformed -= value; }
        }

        /// <summary>
        /// Raised after a swap caused by dragging, with the two indices; direct calls to
        /// swapTabItems do not raise it.
        /// </summary>
        public event TabSwappedEventHandler TabSwapped
        {
            add { tabSwapped += value; }
            remove { tabSwapped -= value; }
        }
        #endregion

        #region public methods
        /// <summary>
        /// Appends: index Controls.Count makes insertTabItem place the tab at freeXPosition and
        /// make it active.
        /// </summary>
        public void addTabItem(Image image, Font font, string text)
        {
            this.insertTabItem(this.Controls.Count, image, font, text);
        }

        public void addTabItem(Image image, string text)
        {
            this.insertTabItem(
                this.Controls.Count,
                image,
                this.defaultFont,
                text);

        }

        /// <summary>
        /// Unhooks the item's handlers and tooltip, disposes the item and lays out the rest. The
        /// active tab is kept as an object reference because indices shift on removal. Example:
        /// tabs A, B, C with C active; removing index 0 finds C again at index 1. If the removed
        /// tab was itself active, no tab is active afterwards.
        /// </summary>
        public void removeTabItem(int index)
        {
            TabControlCoreItem item = (TabControlCoreItem)this.Controls[index];
            this.toolTip.SetToolTip(item, null);

            item.MouseDown -= new MouseEventHandler(this.DADMouseDown);
            item.MouseMove -= new MouseEventHandler(this.DADMouseMove);
            item.MouseUp -= new MouseEventHandler(this.DADMouseUp);
            item.DoubleClick -= new EventHandler(this.doubleClicked);
            item.PropertyChanged -= new EventHandler(
                this.tabItemPropertyChanged);


            item.Image = null;

            TabControlCoreItem activeItem = null;

            if (index != this.ActiveTabItem && this.ActiveTabItem != -1)
            {
                activeItem = (TabControlCoreItem)this.Controls[this.ActiveTabItem];
            }
            // Clearing first deactivates the old tab while its index is still valid.
            this.ActiveTabItem = -1;


            this.Controls.Remove(item);
            item.Dispose();
            // orderTabItems closes the gap from the current leftOffset; shift then pulls the tabs
            // right if the strip was scrolled and now ends short of the right margin.
            this.orderTabItems();
            this.shift();


            if (activeItem != null)
            {
                this.ActiveTabItem = this.Controls.IndexOf(activeItem);
            }
        }
        #endregion

        #region event handlers
        /// <summary>
        /// Makes the sender the active tab and raises TabChanged(old, new), even when the same tab
        /// is clicked again; old is -1 if no tab was active. It is called from mouse down and from
        /// insertTabItem.
        /// </summary>
        private void clicked(object sender, EventArgs e)
        {
            TabControlCoreItem selected = (TabControlCoreItem)sender;
            int index1 = Controls.IndexOf(selected);
            int index2 = this.ActiveTabItem;
            this.ActiveTabItem = index1;
            if (this.tabChanged != null)
            {
                this.tabChanged(index2, index1);
            }
        }

        /// <summary>
        /// Ends any drag in progress before forwarding the double-click.
        /// </summary>
        private void doubleClicked(object sender, EventArgs e)
        {
            this.dragDropItem = null;
            this.tabItemRectangles = null;
            this.dragDropItemIdx = -1;
            if (this.tabCoreDoubleClick != null)
            {
                this.tabCoreDoubleClick(sender, e);
            }
        }

        /// <summary>
        /// OK is false when the converted point lies outside the strip.
        /// </summary>
        private struct AbsCoordResult
        {
            public Point p;
            public bool OK;
        }

        /// <summary>
        /// Turns a point local to the dragged tab into strip coordinates by adding the widths of
        /// the tabs before it to leftOffset. Example: leftOffset 4, padding 0, earlier widths 60
        /// and 80, x 10 gives 154.
        /// </summary>
        private AbsCoordResult getAbsCoord(
            TabControlCoreItem DADItem,
            int x,
            int y)
        {

            //Zuerst den Index der Komponente bestimmen.
            int draggedIndex = this.Controls.IndexOf(DADItem);

            TabControlCoreItem item = null;
            int xOffset = this.leftOffset;
            int i;

            for (i = 0; i < draggedIndex; i++)
            {
                item = (TabControlCoreItem)this.Controls[i];
                xOffset += item.Width + padding;
            }
            AbsCoordResult r = new AbsCoordResult();
            //Absoluter Punkt:

            r.p = new Point(xOffset + x, y);
            // Accepts X in [0, Width) and Y in [0, Height], so the bottom edge still counts.
            if ((r.p.X < 0) || r.p.X >= this.Width || (r.p.Y < 0) || r.p.Y > this.Height)
            {
                r.OK = false;
                return r;
            }
            r.OK = true;
            return r;
        }

        /// <summary>
        /// Rebuilds the x of tab rectIdx from the snapshot widths plus leftOffset rather than from
        /// stored locations, then tests the point against that span and a height starting at 0.
        /// Example: leftOffset 4, padding 0, widths 60 and 80 put tab 2 at 144, so x 150 is inside
        /// if its width exceeds 6.
        /// </summary>
        private bool isInside(
            int rectIdx,
            Point p)
        {
            Rectangle r = (Rectangle)this.tabItemRectangles[rectIdx];
            int xOffset = this.leftOffset;
            int i;
            for (i = 0; i < rectIdx; i++)
            {
                xOffset += ((Rectangle)this.tabItemRectangles[i]).Width + padding;
            }

            if ((p.X >= xOffset) && (p.X < (xOffset + r.Width))
                && (p.Y >= 0) && (p.Y < (r.Height)))
            {
                return true;
            }
            return false;
        }


        /// <summary>
        /// Activates the pressed tab first, which raises TabChanged, then records the drag item and
        /// a snapshot of all tab bounds in Controls order, and then forwards the event.
        /// </summary>
        private void DADMouseDown(object sender, MouseEventArgs e)
        {
            this.clicked(sender, EventArgs.Empty);

            this.dragDropItem = (TabControlCoreItem)sender;
            this.dragDropItemIdx = Controls.IndexOf(dragDropItem);

            this.tabItemRectangles = new ArrayList();

            foreach (TabControlCoreItem item in this.Controls)
            {
                this.tabItemRectangles.Add(new Rectangle(item.Location, item.Size));
            }

            if (this.tabCoreMouseDown != null)
            {
                this.tabCoreMouseDown(sender, e);
            }
        }


        /// <summary>
        /// While dragging, it converts the pointer, which is relative to the pressed tab, into
        /// strip coordinates. Each other tab whose snapshot span contains the point is offered to
        /// TabSwapping subscribers and then swapped. Indices are looked up fresh on every pass
        /// because a swap reorders Controls. The snapshot is not refreshed after a swap. The event
        /// is forwarded on every move, dragging or not.
        /// </summary>
        private void DADMouseMove(object sender, MouseEventArgs e)
        {
            if (this.dragDropItem != null)
            {
                AbsCoordResult P = this.getAbsCoord(dragDropItem, e.X, e.Y);
                if (P.OK)
                {

                    foreach (TabControlCoreItem item in this.Controls)
                    {
                        if (this.dragDropItem != item)
                        {
                            int index1 = this.Controls.IndexOf(this.dragDropItem);
                            int index2 = this.Controls.IndexOf(item);
                            if (isInside(index2, P.p))
                            {
                                TabSwappingEventArgs f;
                                
                                f = new TabSwappingEventArgs(index1, index2, false);
                                this.OnTabSwapping(f);
                                // The swap goes ahead only if no TabSwapping subscriber set
                                // Cancel.
                                if (f.Cancel == false)
                                {
                                    this.swapTabItems(index1, index2);

                                    if (this.tabSwapped != null)
                                    {
                                        this.tabSwapped(index1, index2);
                                    }
                                }
                            }
                        }
                    }
                }
            }

            if (this.tabCoreMouseMove != null)
            {
                this.tabCoreMouseMove(sender, e);
            }

        }

        /// <summary>
        /// Ends the drag, then forwards the event.
        /// </summary>
        private void DADMouseUp(object sender, MouseEventArgs e)
        {
             this.dragDropItem = null;
             this.tabItemRectangles = null;
             this.dragDropItemIdx = -1;

            if (this.tabCoreMouseUp != null)
            {
                this.tabCoreMouseUp(sender, e);
            }

        }

        private void DADMouseLeave(object sender, EventArgs e)
        {
            this.dragDropItem = null;
            this.tabItemRectangles = null;
            this.dragDropItemIdx = -1;
        }

        /// <summary>
        /// emptySpace is Width minus both margins minus the gaps. If the required widths fit, tabs
        /// only grow to their required width. Otherwise each tab gets a fair share; tabs needing
        /// less keep their required width and split the surplus equally among the rest. Example:
        /// Width 208, firstPadding 4, padding 0, required 40, 100, 120 gives emptySpace 200 and
        /// fairSize 66; the surplus of 26 split two ways adds 13, giving widths 40, 79 and 79.
        /// </summary>
        private void ShrinkTabs()
        {
            if (this.Controls.Count < 1)
            {
                return;
            }
            int emptySpace = this.Width - 2 * firstPadding - (this.Controls.Count - 1) * padding;
            int requiredSpace = 0;
            foreach (TabControlCoreItem item in this.Controls)
            {
                requiredSpace += item.getRequiredItemRect().Width;
            }

            // In this case a tab wider than it needs keeps its width; nothing is narrowed.
            if (requiredSpace < emptySpace)
            {
                foreach (TabControlCoreItem item in this.Controls)
                {

                    int itemOptimalWidth = item.getRequiredItemRect().Width;

                    if (itemOptimalWidth > item.Width)
                    {
                        item.Width = itemOptimalWidth;
                    }

                }
                return;
            }

            // Integer division drops the remainder, so the total can end a few pixels short of
            // emptySpace.
            int fairSize = emptySpace / this.Controls.Count;

            int reducedComponentsLength = 0;
            int numberOfComponentsToBeReduced = this.Controls.Count;


            foreach (TabControlCoreItem item in this.Controls)
            {
                if (item.getRequiredItemRect().Width < fairSize)
                {
                    reducedComponentsLength += fairSize - item.getRequiredItemRect().Width;
                    numberOfComponentsToBeReduced --;
                }
            }

            if (numberOfComponentsToBeReduced > 0)
            {
                int extraPadding = (reducedComponentsLength / numberOfComponentsToBeReduced);



                foreach (TabControlCoreItem item in this.Controls)
                {
                    if (item.getRequiredItemRect().Width > fairSize)
                    {
                        item.Width = fairSize + extraPadding;

                    }
                    else
                    {
                        item.Width = item.getRequiredItemRect().Width;
                    }
                }
            }
            
        }

        /// <summary>
        /// Keeps the tooltip in step with the text, then resizes the sender. For an inactive tab
        /// only that tab is resized and repainted, with no layout pass. For the active tab the
        /// strip scrolls or shrinks so that the tab stays within the margins.
        /// </summary>
        private void tabItemPropertyChanged(object sender, EventArgs e)
        {
            TabControlCoreItem senderItem = (TabControlCoreItem)sender;
            Size requiredSize = senderItem.getRequiredItemRect();

            if (this.toolTip.GetToolTip(senderItem) != senderItem.Text)
            {
                this.toolTip.SetToolTip(senderItem, senderItem.Text);
            }

            if (senderItem.Active == false)
            {
                senderItem.Width = requiredSize.Width;
                senderItem.AdjustTextToDisplay();
                senderItem.Invalidate();
            }
            else
            {

                if (this.tabsShrinking == false)
                {

                    //Ist der Tab nach der Änderung groesserFälle
                    if (senderItem.Location.X + requiredSize.Width > Width - firstPadding)
                    {
                        // Example: Width 200, firstPadding 4, tab at x 150 now needing 60 ends at
                        // 210 > 196, so the strip moves 14 left and the tab then ends at 196.
                        shiftItemsLeft(
                            senderItem.Location.X + requiredSize.Width
                            - (Width - firstPadding));
                    }
                    else if (senderItem.Location.X < firstPadding)
                    {
                        // A tab starting left of the margin moves right by the gap, so it starts
                        // exactly at firstPadding.
                        shiftItemsRight(firstPadding - senderItem.Location.X);
                    }
                    senderItem.Width = requiredSize.Width;
                    senderItem.AdjustTextToDisplay();
                    this.orderTabItems();
                }
                else
                {
                    // In shrinking mode all tabs are re-shared; leftOffset returns to the margin
                    // because no scrolling is needed once they fit.
                    senderItem.Width = requiredSize.Width;
                    this.ShrinkTabs();

                    foreach (TabControlCoreItem item in this.Controls)
                    {
                        item.AdjustTextToDisplay();
                    }
                    this.leftOffset = firstPadding;
                    this.orderTabItems();
                }
            }

        }

        #endregion

        /// <summary>
        /// A zero-length shift repacks every tab from the current leftOffset with current widths
        /// and recomputes visibility.
        /// </summary>
        private void orderTabItems()
        {
            this.shiftItemsLeft(0);
        }

        /// <summary>
        /// Acts only when the strip is scrolled left and the last tab ends short of the right
        /// margin. diffleft is negative, so the tabs move right, and the clamp keeps leftOffset
        /// from going above firstPadding. Example: Width 200, firstPadding 4, leftOffset -50, last right edge
        /// 150 gives -46 and leftOffset -4.
        /// </summary>
        private void shift()
        {
            TabControlCoreItem last;
            int diffleft = 0;
            if (this.Controls.Count > 0)
            {
                last = (TabControlCoreItem)
                    this.Controls[this.Controls.Count - 1];

                int rightBorderValue = last.Location.X + last.Width;
                if (rightBorderValue < this.Width - firstPadding && leftOffset < firstPadding)
                {
                    diffleft = rightBorderValue - (this.Width - firstPadding);
                    if (diffleft < leftOffset - firstPadding)
                    {
                        diffleft = leftOffset - firstPadding;
                    }
                    this.shiftItemsLeft(diffleft);
                }
            }
        }

        /// <summary>
        /// Positive length scrolls tabs left and negative scrolls them right. A tab that crosses a
        /// margin is hidden whole, not clipped. Example: Width 200, firstPadding 4, widths 80, 80,
        /// 80 from leftOffset 4 sit at 4, 84 and 164, so the third, ending at 244, is hidden;
        /// shifting by 50 places them at -46 (hidden), 34 and 114 (ending at 194, visible).
        /// </summary>
        private void shiftItemsLeft(int length)
        {
            this.leftOffset -= length;
            this.freeXPosition = this.leftOffset;


            //Mit jedem Durchlauf jeweils um item.width nach links verschieben
            //ausserdem die Tabs ausserhalb gar nicht mehr zeichnen.
            //(geht smooth)
            for (int idx = 0; idx < this.Controls.Count; idx++)
            {
                TabControlCoreItem item = (TabControlCoreItem)this.Controls[idx];

                if ((this.freeXPosition < this.firstPadding) 
                    || ((this.freeXPosition + item.Width > this.Width - this.firstPadding)))
                {
                    item.Visible = false;
                }
                else
                {
                    item.Visible = true;
                }

                item.Location = new Point(this.freeXPosition, 0);
                this.freeXPosition += item.Size.Width + this.padding;

            }

            if (this.itemActionPerformed != null)
            {
                this.itemActionPerformed(this, System.EventArgs.Empty);
            }
            // Passing true repaints the tab items as well as the strip.
            this.Invalidate(true);

        }

        /// <summary>
        /// Negates the length, so a positive value moves tabs right.
        /// </summary>
        private void shiftItemsRight(int length)
        {
            this.shiftItemsLeft(-length);
        }

        /// <summary>
        /// Scrolls back toward the first tab by the distance it lies left of the margin, at most 20
        /// per call. Example: first tab at -50 gives 54, capped to 20, so it moves to -30. If the
        /// first tab sits right of the margin, the negative length moves it left onto the margin.
        /// </summary>
        public void shiftLeft()
        {
            if (this.Controls.Count > 0)
            {
                int length = firstPadding - this.Controls[0].Location.X;
                if (length > 20)
                {
                    length = 20;
                }
                this.shiftItemsRight(length);

            }
        }

        /// <summary>
        /// Moves tabs left only when the last tab ends past the right margin, by that overshoot
        /// capped at 20.
        /// </summary>
        public void shiftRight()
        {
            if (this.Controls.Count > 0)
            {
                int diffright = this.Controls[this.Controls.Count - 1].Location.X
                    + this.Controls[this.Controls.Count - 1].Width;
                if (diffright > this.Width - firstPadding)
                {
                    diffright -= (this.Width - firstPadding);
                    if (diffright > 20)
                    {
                        diffright = 20;
                    }
                    this.shiftItemsLeft(diffright);
                }
            }
        }

        /// <summary>
        /// Swaps the two child positions and rewrites activeTabItem directly so it keeps naming the
        /// same tab object; Active flags are not touched.
        /// </summary>
        public void swapTabItems(int index1, int index2)
        {
            if (index1 < this.Controls.Count && index2 < this.Controls.Count)
            {
                TabControlCoreItem item1 = (TabControlCoreItem)this.Controls[index1];
                TabControlCoreItem item2 = (TabControlCoreItem)this.Controls[index2];

                // Two SetChildIndex calls swap both adjacent and distant pairs. Example: A, B, C
                // swapping 0 and 2 gives B, C, A, then C, B, A.
                this.Controls.SetChildIndex(item1, index2);
                this.Controls.SetChildIndex(item2, index1);

                if (item1.Active)
                {
                    this.activeTabItem = index2;
                }
                else if (item2.Active)
                {
                    this.activeTabItem = index1;
                }

                this.orderTabItems();
            }
            else
            {
                throw new System.IndexOutOfRangeException(
                    "index1 or index2 is out of range!");
            }
        }

        #region protected & private methods

        /// <summary>
        /// Accepts index in [0, Count]; any other index is ignored. The new tab takes its required
        /// width and the strip's height and is wired to the drag and property handlers. It is then
        /// made active.
        /// </summary>
        public void insertTabItem(int index, Image image, Font font, string text)
        {
            if ((index <= this.Controls.Count) && (index >= 0))
            {
                this.SuspendLayout();

                TabControlCoreItem item = new TabControlCoreItem(this, image, font, text);

                this.toolTip.SetToolTip(item, text);

                int requiredWidth = item.getRequiredItemRect().Width;
                item.Size = new Size(requiredWidth, this.Height);

                item.Name = "TabControlCoreItem";
                item.MouseDown += new MouseEventHandler(this.DADMouseDown);
                item.MouseMove += new MouseEventHandler(this.DADMouseMove);
                item.MouseUp += new MouseEventHandler(this.DADMouseUp);
                item.DoubleClick += new EventHandler(this.doubleClicked);
                item.PropertyChanged += new EventHandler(
                    this.tabItemPropertyChanged);


                // Inserting before an existing tab takes that tab's location and pushes it and
                // every later tab right by the new width plus padding.
                if ((this.Controls.Count > 0) && (index < this.Controls.Count))
                {
                    Point p = this.Controls[index].Location;

                    for (int idx = index; idx < this.Controls.Count; idx++)
                    {
                        TabControlCoreItem entry =
                            (TabControlCoreItem)this.Controls[idx];
                        entry.Location = new Point(
                            entry.Location.X + item.Width + this.padding,
                            item.Location.Y);

                    }
                    item.Location = p;
                }
                else
                {
                    item.Location = new Point(freeXPosition, 0);
                }

                // Keeps the index on the same tab. Example: active 2, insert at 1 gives 3. With no
                // active tab, -1 is never at or above a valid index.
                if (index <= this.activeTabItem)
                {
                    this.activeTabItem++;
                }

                this.Controls.Add(item);
                // Controls.Add appends at the end, so SetChildIndex is needed only when inserting
                // before the last position.
                if (index < this.Controls.Count - 1)
                {
                    this.Controls.SetChildIndex(item, index);
                }

                // clicked reads the already adjusted active index as the old index when it raises
                // TabChanged.
                this.clicked(item, EventArgs.Empty);
                this.ResumeLayout(false);
            }
        }

        public void insertTabItem(int index, Image image, string text)
        {
            this.insertTabItem(
                index,
                image,
                this.defaultFont,
                text);
        }

        /// <summary>
        /// In shrinking mode widths are re-shared and layout restarts at the margin. Otherwise,
        /// when the strip is scrolled and space is free after the last tab, tabs move right by the
        /// smaller of the two gaps. Example: firstPadding 4, leftOffset -30, last edge 150, Width
        /// 200 gives 34 and 46, so tabs move 34 and leftOffset becomes 4.
        /// </summary>
        protected override void OnResize(EventArgs e)
        {
            base.OnResize(e);

            if (this.tabsShrinking)
            {
                this.ShrinkTabs();

                foreach (TabControlCoreItem item in this.Controls)
                {
                    item.AdjustTextToDisplay();
                }
                this.leftOffset = firstPadding;
                this.orderTabItems();

            }
            else
            {
                if (this.Controls.Count > 0)
                {

                    TabControlCoreItem last = (TabControlCoreItem)
                        this.Controls[this.Controls.Count - 1];

                    int diffleft = firstPadding - this.leftOffset;
                    int diffRight = this.Width - (last.Location.X + last.Width + firstPadding);
                    if ((diffleft > 0) && (diffRight > 0))
                    {
                        if (diffleft > diffRight)
                        {
                            this.shiftItemsRight(diffRight);
                        }
                        else
                        {
                            this.shiftItemsRight(diffleft);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Raises TabSwapping with the strip as sender; subscribers can set Cancel on the shared
        /// args to block the swap.
        /// </summary>
        protected virtual void OnTabSwapping(TabSwappingEventArgs e)
        {
            if (this.TabSwapping != null)
            {
                this.TabSwapping(this, e);
            }
        }

        #endregion
    }
}
