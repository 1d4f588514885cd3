/*
 * Keeps a view layout as a tree of panels: each panel is empty, holds one LayoutControl, or is
 * split by a SplitContainer into two child LayoutPanels. Child panels pass their control requests
 * and change events up to their parent, so the root's GetControlInstance handler makes every
 * control, and the root's LayoutChanged hears every change with the changed panel as sender. Drops
 * and loads go through LayoutState snapshots: TakeState walks the tree into a snapshot,
 * RestoreState rebuilds the tree from one, and DoLayoutAction records the root's before and after
 * snapshots as one history item. Selection lives only on the root, so all panels of a tree share
 * it.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using ELDENIA.ADK.UI;

namespace ELDENIA.Arena.UI.Visualization
{
    /// <summary>
    /// Raised with the panel where the change happened, not the panel whose event is handled,
    /// because child panels pass their own sender up unchanged.
    /// </summary>
    public delegate void LayoutChangedHandler(LayoutPanel sender, LayoutChangeType change);

    /// <summary>
    /// Returns the control for a type name, or null when none can be made. A null return leaves the
    /// panel as it was on a drop, and empty on a restore.
    /// </summary>
    public delegate LayoutControl GetControlInstanceHandler(object sender, LayoutControlType controlType);

    /// <summary>
    /// A panel of a view layout. It is empty, holds one layout control, or is split in two child
    /// panels (horizontally: one above the other; vertically: side by side). Toolbox items dropped
    /// on it split it or put a control in it; each change is one undoable action of the editor's
    /// history (when the form is an IActionHistoryContext). The layout is read from and written to
    /// the design model's Panel.
    /// </summary>
    public class LayoutPanel : Panel
    {
        /// <summary>
        /// Toolbox type names that DropToolboxType treats as split commands instead of control
        /// types.
        /// </summary>
        public const string SPLIT_HORIZONTALLY = "SplitHorizontally";
        public const string SPLIT_VERTICALLY = "SplitVertically";

        /// <summary>
        /// At most one of m_control and m_split is set. SetControl drops the split before taking a
        /// control, and both callers of SplitInto empty the panel first.
        /// </summary>
        private LayoutControl m_control;
        private SplitContainer m_split;
        /// <summary>
        /// Only read and written on the root panel, through SelectedControl.
        /// </summary>
        private LayoutControl m_selectedControl;

        public event LayoutChangedHandler LayoutChanged;
        public event GetControlInstanceHandler GetControlInstance;

        public LayoutPanel()
        {
            // Without this the panel never gets OnDragOver or OnDragDrop.
            AllowDrop = true;
        }

        public string ID { get; set; }

        /// <summary>
        /// Copied into each child panel when a split creates it; a later change does not reach
        /// children that already exist.
        /// </summary>
        public bool CanBeSelected { get; set; }

        public bool IsControlSelected { get; set; }

        #region Structure

        public LayoutPanel ParentPanel
        {
            get
            {
                // Walks past the SplitterPanel and SplitContainer that sit between a child panel
                // and its parent panel, up to the nearest LayoutPanel.
                for (Control c = Parent; c != null; c = c.Parent)
                {
                    if (c is LayoutPanel)
                        return (LayoutPanel)c;
                }
                return null;
            }
        }

        public LayoutPanel RootPanel
        {
            // Recurses up the ParentPanel chain, and each step repeats the upward walk, so the
            // cost grows with depth.
            get { return IsRootPanel ? this : ParentPanel.RootPanel; }
        }

        public bool IsRootPanel
        {
            get { return ParentPanel == null; }
        }

        public bool IsContainerPanel
        {
            get { return m_split != null; }
        }

        public bool IsEmptyPanel
        {
            get { return m_split == null && m_control == null; }
        }

        public LayoutControl Control
        {
            get { return m_control; }
        }

        public LayoutPanel Panel1
        {
            // Each half of the split holds only the child LayoutPanel that SplitInto added, so
            // index 0 is that panel.
            get { return m_split == null ? null : (LayoutPanel)m_split.Panel1.Controls[0]; }
        }

        public LayoutPanel Panel2
        {
            get { return m_split == null ? null : (LayoutPanel)m_split.Panel2.Controls[0]; }
        }

        /// <summary>
        /// Every control of this panel and of the panels in it.
        /// </summary>
        public LayoutControl[] AllControls
        {
            get
            {
                List<LayoutControl> list = new List<LayoutControl>();
                CollectControls(list);
                return list.ToArray();
            }
        }

        /// <summary>
        /// Depth-first with Panel1 before Panel2 at every split; empty panels add nothing.
        /// </summary>
        private void CollectControls(List<LayoutControl> list)
        {
            if (m_control != null)
                list.Add(m_control);
            else if (m_split != null)
            {
                Panel1.CollectControls(list);
                Panel2.CollectControls(list);
            }
        }

        public LayoutControl SelectedControl
        {
            // Every panel reads and writes the root's field, so a selection set through any panel
            // is seen by all panels of the tree.
            get { return RootPanel.m_selectedControl; }
            set { RootPanel.m_selectedControl = value; }
        }

        #endregion

        #region Changing

        /// <summary>
        /// Splits the panel in two; what it held goes to the first half.
        /// </summary>
        public void Split(Orientation orientation)
        {
            // The control is taken before SetControl(null) because that call forgets it.
            // SetControl only removes the control from Controls without disposing it, so it can be
            // put into the first half.
            LayoutControl control = m_control;
            SetControl(null);
            SplitInto(orientation, 0.5);
            if (control != null)
                Panel1.SetControl(control);
            // The Split change is raised once for this panel, after the control has moved.
            OnLayoutChanged(this, LayoutChangeType.Split);
        }

        private void SplitInto(Orientation orientation, double ratio)
        {
            // In WinForms, Horizontal orientation stacks the halves one above the other, so the
            // splitter position is measured along the height; Vertical measures it along the
            // width.
            m_split = new SplitContainer();
            m_split.Dock = DockStyle.Fill;
            m_split.Orientation = orientation;
            Controls.Add(m_split);
            LayoutPanel first = CreateChildPanel();
            LayoutPanel second = CreateChildPanel();
            m_split.Panel1.Controls.Add(first);
            m_split.Panel2.Controls.Add(second);
            int size = orientation == Orientation.Horizontal ? m_split.Height : m_split.Width;
            // A zero size means the container is not laid out yet, and SplitterDistance keeps its
            // default. Example: a height of 400 with ratio 0.5 gives 200; ratio 0.05 gives 20,
            // raised to Panel1MinSize when that is larger.
            if (size > 0)
                m_split.SplitterDistance = Math.Max(m_split.Panel1MinSize, (int)(size * ratio));
        }

        private LayoutPanel CreateChildPanel()
        {
            LayoutPanel panel = new LayoutPanel();
            panel.Dock = DockStyle.Fill;
            panel.CanBeSelected = CanBeSelected;
            // A child's request goes to this panel's RequestControl, which asks this panel's own
            // handler in turn, so every request ends at the root's GetControlInstance subscriber.
            panel.GetControlInstance += delegate(object sender, LayoutControlType type) { return RequestControl(type); };
            // Passes the child's own sender up unchanged, so listeners on the root learn which
            // panel changed.
            panel.LayoutChanged += delegate(LayoutPanel sender, LayoutChangeType change) { OnLayoutChanged(sender, change); };
            return panel;
        }

        private LayoutControl RequestControl(LayoutControlType type)
        {
            // Returns null when no handler is attached, which callers treat as no control being
            // available.
            return GetControlInstance != null ? GetControlInstance(this, type) : null;
        }

        /// <summary>
        /// Puts control in the panel in place of what it held (null empties the panel).
        /// </summary>
        public void SetControl(LayoutControl control)
        {
            // A split and its child panels are disposed, so whatever they held is discarded; a
            // single control, by contrast, is only removed.
            if (m_split != null)
            {
                Controls.Remove(m_split);
                m_split.Dispose();
                m_split = null;
            }
            if (m_control != null)
            {
                Controls.Remove(m_control);
                // Clears the shared selection when the outgoing control was selected, so the
                // selection never points at a control that has left the tree.
                if (SelectedControl == m_control)
                    SelectedControl = null;
            }
            m_control = control;
            if (control != null)
            {
                control.Dock = DockStyle.Fill;
                Controls.Add(control);
                // Docking fills the panel first, so ResetLayout lets the control adjust to its new
                // place.
                control.ResetLayout();
            }
        }

        protected void OnLayoutChanged(LayoutPanel sender, LayoutChangeType change)
        {
            if (LayoutChanged != null)
                LayoutChanged(sender, change);
        }

        #endregion

        #region Drag and drop from the toolbox

        protected override void OnDragOver(DragEventArgs e)
        {
            base.OnDragOver(e);
            // Only toolbox items are accepted; any other drag shows the no-drop cursor.
            e.Effect = e.Data.GetDataPresent(typeof(ToolboxType)) ? DragDropEffects.Copy : DragDropEffects.None;
        }

        protected override void OnDragDrop(DragEventArgs e)
        {
            base.OnDragDrop(e);
            // Data that is not a ToolboxType ends the drop with no change.
            ToolboxType type = e.Data.GetData(typeof(ToolboxType)) as ToolboxType;
            if (type == null)
                return;
            // A drop on a split panel goes to the child panel under the pointer.
            LayoutPanel target = FindPanelAt(PointToClient(new Point(e.X, e.Y)));
            target.DropToolboxType(type);
        }

        private LayoutPanel FindPanelAt(Point clientPoint)
        {
            if (m_split == null)
                return this;
            foreach (LayoutPanel child in new LayoutPanel[] { Panel1, Panel2 })
            {
                // Each child's client rectangle is mapped to the screen and back into this panel's
                // client coordinates so it can be compared with the point. The point is then
                // converted into the child's coordinates for the recursive step.
                Rectangle bounds = RectangleToClient(child.RectangleToScreen(child.ClientRectangle));
                if (bounds.Contains(clientPoint))
                    return child.FindPanelAt(child.PointToClient(PointToScreen(clientPoint)));
            }
            // A point on the splitter bar lies in neither half, so the container panel itself is
            // the target.
            return this;
        }

        /// <summary>
        /// Splits the panel or puts in it the control of the toolbox type, as one undoable action.
        /// </summary>
        public void DropToolboxType(ToolboxType type)
        {
            DoLayoutAction(delegate
            {
                // Only the exact constant names split the panel. Any other name is requested as a
                // control type, together with the toolbox item's data.
                if (type.Type == SPLIT_HORIZONTALLY)
                    Split(Orientation.Horizontal);
                else if (type.Type == SPLIT_VERTICALLY)
                    Split(Orientation.Vertical);
                else
                {
                    LayoutControl control = RequestControl(new LayoutControlType(type.Type, type.Data));
                    if (control == null)
                        return;
                    SetControl(control);
                    // InitNewControl runs after SetControl, so the control is already docked in
                    // its panel. It runs only for user drops, not for restores.
                    control.InitNewControl();
                    OnLayoutChanged(this, LayoutChangeType.ControlAdded);
                }
            });
        }

        /// <summary>
        /// Runs a change of the layout as one action of the form's history: undo and redo put back
        /// the whole layout as it was before and after.
        /// </summary>
        private void DoLayoutAction(Action change)
        {
            // The snapshots cover the whole tree from the root, not just this panel, so undo and
            // redo rebuild every panel.
            LayoutPanel root = RootPanel;
            IActionHistoryContext context = root.FindForm() as IActionHistoryContext;
            // Must be taken before change runs, because the change replaces the controls that the
            // snapshot reads.
            LayoutState before = root.TakeState();
            change();
            // Without a form that is an IActionHistoryContext with a history, the change stays
            // applied but cannot be undone.
            if (context == null || context.History == null)
                return;
            LayoutState after = root.TakeState();
            context.History.DoAction(ActionHistoryItem.CreateDone(
                s => { root.RestoreState(after); return true; },
                s => { root.RestoreState(before); return true; }));
        }

        #endregion

        #region Layout model

        /// <summary>
        /// Builds the panels and controls that the design model's panel describes.
        /// </summary>
        public void LoadLayout(ELDENIA.Arena3D.Design.Panel layout)
        {
            // Goes through RestoreState, so the GetControlInstance handler makes each control and
            // LayoutChanged is raised.
            RestoreState(LayoutState.FromModel(layout));
        }

        /// <summary>
        /// Writes the panels and controls into the design model's panel.
        /// </summary>
        public void StoreLayout(ELDENIA.Arena3D.Design.Panel layout)
        {
            // ToModel clears the model panel's component first, so the model ends up matching the
            // current tree.
            TakeState().ToModel(layout);
        }

        private LayoutState TakeState()
        {
            LayoutState state = new LayoutState();
            if (m_split != null)
            {
                state.Orientation = m_split.Orientation;
                int size = m_split.Orientation == Orientation.Horizontal ? m_split.Height : m_split.Width;
                // Example: a SplitterDistance of 150 in a height of 600 gives 0.25; a zero size
                // stores 0.5.
                state.Ratio = size > 0 ? (double)m_split.SplitterDistance / size : 0.5;
                state.Panel1 = Panel1.TakeState();
                state.Panel2 = Panel2.TakeState();
            }
            else if (m_control != null)
            {
                // The runtime class name is stored, and RestoreState requests a control by that
                // name with null data. The GetControlInstance handler therefore gets class names
                // here and toolbox type names on drops.
                state.ControlType = m_control.GetType().Name;
                // A control without Properties stores a null bag.
                state.PropertyBag = m_control.Properties != null ? m_control.Properties.GetControlProperties() : null;
            }
            return state;
        }

        private void RestoreState(LayoutState state)
        {
            // Layout is suspended while the tree is torn down and rebuilt, and resumed at the end.
            SuspendLayout();
            SetControl(null);
            // A state is a split when it has Panel1. Panel2 is then read without a check, because
            // TakeState and FromModel set both halves together.
            if (state.Panel1 != null)
            {
                SplitInto(state.Orientation, state.Ratio);
                Panel1.RestoreState(state.Panel1);
                Panel2.RestoreState(state.Panel2);
            }
            else if (state.ControlType != null)
            {
                // When the handler returns null for the stored type, the panel stays empty.
                LayoutControl control = RequestControl(new LayoutControlType(state.ControlType, null));
                if (control != null)
                {
                    // Properties are set before the control enters the panel, so ResetLayout in
                    // SetControl sees the restored values.
                    if (control.Properties != null)
                        control.Properties.SetControlProperties(state.PropertyBag);
                    SetControl(control);
                }
            }
            ResumeLayout();
            // Raised as Merge on every restore. Each rebuilt child's Merge also reaches this panel
            // through the handlers that CreateChildPanel attached.
            OnLayoutChanged(this, LayoutChangeType.Merge);
        }

        #endregion

        #region History paths

        /// <summary>
        /// "Layout" followed by the half ("1" or "2") taken at each split down to this panel.
        /// </summary>
        public ActionHistoryPath GetRootPath()
        {
            ActionHistoryPath path = new ActionHistoryPath("Layout");
            List<string> halves = new List<string>();
            // The walk goes from this panel upward, so each half is inserted at the front to give
            // root-first order. Example: the second half of the root's first half gives "1", "2".
            for (LayoutPanel panel = this; !panel.IsRootPanel; panel = panel.ParentPanel)
                halves.Insert(0, panel.ParentPanel.Panel1 == panel ? "1" : "2");
            foreach (string half in halves)
                path.SetNext(new ActionHistoryPath(half));
            return path;
        }

        public object GetContextByRootPath(ActionHistoryPath path)
        {
            LayoutPanel panel = RootPanel;
            // The head of the path ("Layout") is skipped, and a null path gives the root. Any
            // segment other than "1" takes Panel2. When a step reaches a panel that is not split,
            // Panel1 or Panel2 is null, the loop stops, and null is returned.
            for (ActionHistoryPath item = path == null ? null : path.Next; item != null && panel != null; item = item.Next)
                panel = item.Path == "1" ? panel.Panel1 : panel.Panel2;
            return panel;
        }

        #endregion
    }
}
