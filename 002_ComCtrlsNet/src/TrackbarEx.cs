/*
 * Draws and drives a slider control that shows either one handle (Value style) or two handles over
 * a shared scale (Range style), with optional tick marks, a coloured bar between the handles,
 * hover and selected handle images, and a value tooltip. Values live in m_range. They are changed
 * by the Value1 and Value2 setters, by Increment and Decrement (called from the arrow, page, Home
 * and End keys) and by SetValueFromPosition (called from mouse press and drag), and these raise
 * ValueChanged through OnValueChanged. OnPaint recomputes m_trackerRect1 and m_trackerRect2 from
 * the current values on every paint, and the mouse handlers hit-test against those rectangles, so
 * a press on a handle is recognised only after the control has painted at least once. The selected
 * handle, held in m_selection, decides which value keyboard and drag input changes.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ComCtrlsNet
{
    /// <summary>
    /// The Value1 and Value2 setters, Increment and Decrement clamp values into Minimum..Maximum,
    /// but nothing keeps Value1 below Value2; painting places the range bar by whichever handle
    /// lies further left or lower, so the handles may cross.
    /// </summary>
    public class TrackbarEx : Control
    {
        #region Public Events           
            /// <summary>
            /// Raised with a ValueEventArgs built from m_range after a value is set through Value1,
            /// Value2, Increment or Decrement, or by a mouse press or drag; the mouse path raises
            /// it only when one of the two values actually changed.
            /// </summary>
            public event Action<object, ValueEventArgs> ValueChanged;
            /// <summary>
            /// Raised by the Selection setter only when the selected handle changes, after the
            /// repaint has been requested.
            /// </summary>
            public event EventHandler SelectionChanged;
        #endregion

        #region Public Properties
            /// <summary>
            /// Step used by PageUp and PageDown; values below 1 are stored as 1, so both 0 and -5
            /// become 1.
            /// </summary>
            public int LargeChange
            {
                get { return m_largeChange; }
                set
                {
                    m_largeChange = value;
                    if (m_largeChange < 1)
                        m_largeChange = 1;
                }
            }

            /// <summary>
            /// Step used by the arrow keys, clamped to at least 1 in the same way as LargeChange.
            /// </summary>
            public int SmallChange
            {
                get { return m_smallChange; }
                set
                {
                    m_smallChange = value;
                    if (m_smallChange < 1)
                        m_smallChange = 1;
                }
            }

            /// <summary>
            /// Kept within 1..tracker height: with a tracker height of 16, setting 40 stores 16 and
            /// setting 0 stores 1. Setting the value already stored does nothing, not even a
            /// repaint.
            /// </summary>
            public int TrackLineWidth
            {
                get { return m_trackLineWidth; }
                set
                {
                    if (m_trackLineWidth != value)
                    {
                        m_trackLineWidth = value;
                        if (m_trackLineWidth < 1)
                            m_trackLineWidth = 1;
                        if (m_trackLineWidth > m_trackerSize.Height)
                            m_trackLineWidth = m_trackerSize.Height;

                        Invalidate();
                    }
                }
            }

            /// <summary>
            /// Spacing in value units between tick marks; the clamp to at least 1 keeps the
            /// divisions in DrawTickLine and DrawTickTextLine away from zero.
            /// </summary>
            public int TickFrequency
            {
                get
                {
                    return m_tickFrequency;
                }
                set
                {
                    if (m_tickFrequency != value)
                    {
                        m_tickFrequency = value;
                        if (m_tickFrequency < 1)
                            m_tickFrequency = 1;

                        Invalidate();
                    }
                }
            }

            /// <summary>
            /// Chooses the sides of the track that get ticks; it also changes TrackbarHeight, which
            /// sets the mouse click zones and the size of the focus rectangle.
            /// </summary>
            public TickStyle TickStyle
            {
                get { return m_tickStyle; }
                set
                {
                    if (m_tickStyle != value)
                    {
                        m_tickStyle = value;

                        Invalidate();
                    }
                }
            }

            /// <summary>
            /// Unlike the Value setters, this raises no ValueChanged even when it moves Value1 or
            /// Value2; it only repaints.
            /// </summary>
            public int Minimum
            {
                get { return m_minimum; }
                set
                {
                    m_minimum = value;
                    // Maximum is raised before the values are clamped, so Minimum <= Value1, Value2 <=
                    // Maximum holds afterwards.
                    if (m_minimum > m_maximum)
                        m_maximum = m_minimum;
                    if (m_minimum > m_range.Value1)
                        m_range.Value1 = m_minimum;
                    if (m_minimum > m_range.Value2)
                        m_range.Value2 = m_minimum;

                    Invalidate();
                }
            }

            /// <summary>
            /// Also raises no ValueChanged when it pulls the values down; it only repaints.
            /// </summary>
            public int Maximum
            {
                get { return m_maximum; }
                set
                {
                    m_maximum = value;
                    // Lowering Maximum pulls Value1, Value2 and, if needed, Minimum down with it.
                    if (m_maximum < m_range.Value1)
                        m_range.Value1 = m_maximum;
                    if (m_maximum < m_range.Value2)
                        m_range.Value2 = m_maximum;
                    if (m_maximum < m_minimum)
                        m_minimum = m_maximum;

                    Invalidate();
                }
            }

            /// <summary>
            /// Out-of-range input is clamped, not rejected: with Minimum 0 and Maximum 100, setting
            /// 150 stores 100. The test for a change compares the requested number, before
            /// clamping, with the stored value.
            /// </summary>
            public int Value1
            {
                get
                {
                    return m_range.Value1;
                }
                set
                {
                    if (m_range.Value1 != value)
                    {
                        if (value < m_minimum)
                            m_range.Value1 = m_minimum;
                        else if (value > m_maximum)
                            m_range.Value1 = m_maximum;
                        else
                            m_range.Value1 = value;
                        this.OnValueChanged();
                        Invalidate();
                    }
                }
            }

            /// <summary>
            /// Same clamping and notification as Value1, but for the second handle, which is drawn
            /// and hit-tested only in Range style.
            /// </summary>
            public int Value2
            {
                get
                {
                    return m_range.Value2;
                }
                set
                {
                    if (m_range.Value2 != value)
                    {
                        if (value < m_minimum)
                            m_range.Value2 = m_minimum;
                        else if (value > m_maximum)
                            m_range.Value2 = m_maximum;
                        else
                            m_range.Value2 = value;

                        this.OnValueChanged();

                        Invalidate();
                    }
                }
            }

            /// <summary>
            /// Switching style recomputes m_trackerSize from the tracker images, which changes the
            /// handle rectangles, TrackbarHeight and the mapping between values and pixels.
            /// </summary>
            public TrackbarStyle Style
            {
                get { return m_style; }
                set
                {
                    if (m_style != value)
                    {
                        m_style = value;
                        ValidateTrackerSize();
                        Invalidate();
                    }
                }
            }

            /// <summary>
            /// Swaps Width and Height when the current shape does not match the new orientation, so
            /// a 200x45 control set to Vertical becomes 45x200 and the long side carries the track.
            /// </summary>
            public Orientation Orientation
            {
                get { return m_orientation; }
                set
                {
                    if (value != m_orientation)
                    {
                        m_orientation = value;
                        if (m_orientation == Orientation.Horizontal)
                        {
                            if (Width < Height)
                            {
                                int temp = Width; Width = Height; Height = temp;
                            }
                        }
                        else
                        {
                            if (Width > Height)
                            {
                                int temp = Width; Width = Height; Height = temp;
                            }
                        }
                        Invalidate();
                    }
                }
            }

            public Color TickColor
            {
                get { return m_tickColor; }
                set
                {
                    if (m_tickColor != value)
                    {
                        m_tickColor = value;
                        Invalidate();
                    }
                }
            }

            public Color TrackLineColor
            {
                get { return m_trackLineColor; }
                set
                {
                    if (m_trackLineColor != value)
                    {
                        m_trackLineColor = value;
                        Invalidate();
                    }
                }
            }

            /// <summary>
            /// Fill colour of the bar painted between the centres of the two handles.
            /// </summary>
            public Color RangeBarColor
            {
                get { return m_rangeBarColor; }
                set
                {
                    if (m_rangeBarColor != value)
                    {
                        m_rangeBarColor = value;
                        Invalidate();
                    }
                }
            }

            /// <summary>
            /// Names the handle that keyboard steps and drags act on; with None, Increment and
            /// Decrement compute a value but store nothing.
            /// </summary>
            public TrackbarSelection Selection
            {
                get { return m_selection; }
                set
                {
                    if (m_selection != value)
                    {
                        m_selection = value;
                        Invalidate();
                        OnSelectionChanged();
                    }
                }
            }

            /// <summary>
            /// Turning this off clears the tooltip text at once; turning it on shows nothing until
            /// ProcessTooltip runs on the next mouse move.
            /// </summary>
            public bool ShowValueTooltip
            {
                get { return m_showValueTooltip; }
                set
                {
                    this.m_showValueTooltip = value;
                    if (!m_showValueTooltip)
                        m_tooltip.SetToolTip(this, String.Empty);
                }
            }

            /// <summary>
            /// Thickness of the painted band across the track: the tracker height, plus the indent
            /// on both sides, plus the tick height and a 1-pixel gap for each side that has ticks.
            /// With a tracker height of 16, indent 6, tick height 4 and TickStyle.Both this is 16 +
            /// 12 + 2 * 5 = 38; with TickStyle.None it is 28.
            /// </summary>
            protected int TrackbarHeight
            {
                get
                {
                    int trackBarHeight = m_trackerSize.Height + 2 * m_indent;
                    switch (m_tickStyle)
                    {
                        case TickStyle.TopLeft:
                        case TickStyle.BottomRight:
                            trackBarHeight += m_tickHeight + 1;
                            break;
                        case TickStyle.Both:
                            trackBarHeight += 2 * (m_tickHeight + 1);
                            break;
                    }

                    return trackBarHeight;
                }
            }
        #endregion

        #region Public Method
            /// <summary>
            /// Starts from the selected handle's value, steps up by value and clamps at Maximum:
            /// with Value1 95, Maximum 100 and Increment(10), 105 becomes 100. A handle already at
            /// or above Maximum is set to Maximum. With no handle selected, the computed value is
            /// dropped and nothing is raised; otherwise ValueChanged is raised even if the value
            /// did not move.
            /// </summary>
            public void Increment(int value)
            {
                int tempValue = m_minimum;
                if (m_selection == TrackbarSelection.Tracker1)
                    tempValue = m_range.Value1;
                else if (m_selection == TrackbarSelection.Tracker2)
                    tempValue = m_range.Value2;

                if (tempValue < m_maximum)
                {
                    tempValue += value;
                    if (tempValue > m_maximum)
                        tempValue = m_maximum;
                }
                else
                    tempValue = m_maximum;

                if (m_selection == TrackbarSelection.Tracker1)
                {
                    m_range.Value1 = tempValue;
                    OnValueChanged();
                    Invalidate();
                }
                else if (m_selection == TrackbarSelection.Tracker2)
                {
                    m_range.Value2 = tempValue;
                    OnValueChanged();
                    Invalidate();
                }
            }

            /// <summary>
            /// Mirror of Increment toward Minimum: with Value2 3, Minimum 0 and Decrement(5), -2
            /// becomes 0.
            /// </summary>
            public void Decrement(int value)
            {
                int newValue = m_maximum;
                if (m_selection == TrackbarSelection.Tracker1)
                    newValue = m_range.Value1;
                else if (m_selection == TrackbarSelection.Tracker2)
                    newValue = m_range.Value2;

                if (newValue > m_minimum)
                {
                    newValue -= value;
                    if (newValue < m_minimum)
                        newValue = m_minimum;
                }
                else
                    newValue = m_minimum;

                if (m_selection == TrackbarSelection.Tracker1)
                {
                    m_range.Value1 = newValue;
                    OnValueChanged();
                    Invalidate();
                }
                else if (m_selection == TrackbarSelection.Tracker2)
                {
                    m_range.Value2 = newValue;
                    OnValueChanged();
                    Invalidate();
                }
            }
        #endregion

            /// <summary>
            /// Wraps m_range in a ValueEventArgs, so every change path reports both values,
            /// whichever handle moved.
            /// </summary>
            protected void OnValueChanged()
            {
                OnValueChanged(new ValueEventArgs(m_range));
            }

            /// <summary>
            /// Virtual so a derived control can act around raising ValueChanged; nothing is raised
            /// when no handler is attached.
            /// </summary>
            protected virtual void OnValueChanged(ValueEventArgs args)
            {
                if (ValueChanged != null)
                    ValueChanged(this, args);
            }

            /// <summary>
            /// Virtual hook for Selection changes; nothing is raised when no handler is attached.
            /// </summary>
            protected virtual void OnSelectionChanged()
            {
                if (SelectionChanged != null)
                    SelectionChanged(this, EventArgs.Empty);
            }

        #region Constructor        
            /// <summary>
            /// ResizeRedraw repaints on every resize, which matters because the handle rectangles
            /// used for hit-testing are recomputed only in OnPaint. InitTracker must run here,
            /// before any Style change, because ValidateTrackerSize reads the rotated images it
            /// creates.
            /// </summary>
            public TrackbarEx()
            {
                this.SetStyle(ControlStyles.ResizeRedraw | ControlStyles.SupportsTransparentBackColor | ControlStyles.AllPaintingInWmPaint | ControlStyles.DoubleBuffer, true);
                InitTracker();
            }
        #endregion

        #region Destructor
            /// <summary>
            /// Releases the twelve tracker images, rotated clones included, only when disposing is
            /// true; otherwise only the base class runs.
            /// </summary>
            protected override void Dispose(bool disposing)
            {
                if (disposing)
                {
                    m_tracker.Dispose();
                    m_trackerR90.Dispose();
                    m_trackerR180.Dispose();
                    m_trackerR270.Dispose();
                    m_trackerHot.Dispose();
                    m_trackerHotR90.Dispose();
                    m_trackerHotR180.Dispose();
                    m_trackerHotR270.Dispose();
                    m_trackerSelected.Dispose();
                    m_trackerSelectedR90.Dispose();
                    m_trackerSelectedR180.Dispose();
                    m_trackerSelectedR270.Dispose();
                }
                base.Dispose(disposing);
            }
        #endregion

        #region Private Fields                
            private int m_largeChange = 2;
            private int m_smallChange = 1;

            private Orientation m_orientation;

            /// <summary>
            /// ValidateTrackerSize replaces this during construction. In both orientations Width is
            /// the handle's length along the track and Height its extent across it.
            /// </summary>
            private Size m_trackerSize = new Size(16, 16); 
            private int m_trackLineWidth = 4;
            private int m_minimum;
            private int m_maximum = 100;
            /// <summary>
            /// Length of each tick mark across the track; it is also part of TrackbarHeight.
            /// </summary>
            private int m_tickHeight = 4;
            private int m_tickFrequency = 10;
            private TickStyle m_tickStyle = TickStyle.Both;

            /// <summary>
            /// Margin in pixels between the client edge and the track, ticks and handles; OnPaint
            /// and SetValueFromPosition both use it, so pointer positions map onto the same values
            /// that are drawn.
            /// </summary>
            private int m_indent = 6;
            /// <summary>
            /// Holds Value1 and Value2 and is passed whole to ValueEventArgs.
            /// </summary>
            private Range m_range;

            private Color m_tickColor = Color.FromArgb(148, 146, 148);
            private Color m_trackLineColor = Color.FromArgb(90, 93, 90);
            private Color m_rangeBarColor = Color.FromArgb(41, 57, 199);
            
            /// <summary>
            /// Base handle image and its three rotations; Range style uses the 0 and 180 degree
            /// versions when horizontal and the 270 and 90 degree versions when vertical.
            /// </summary>
            private Image m_tracker;
            private Image m_trackerR90;
            private Image m_trackerR180;
            private Image m_trackerR270;

            /// <summary>
            /// Images drawn while the pointer hovers a handle.
            /// </summary>
            private Image m_trackerHot;
            private Image m_trackerHotR90;
            private Image m_trackerHotR180;
            private Image m_trackerHotR270;

            /// <summary>
            /// Images drawn for the selected handle in Range style.
            /// </summary>
            private Image m_trackerSelected;
            private Image m_trackerSelectedR90;
            private Image m_trackerSelectedR180;
            private Image m_trackerSelectedR270;                     

            /// <summary>
            /// Handle rectangles rebuilt by every OnPaint and read by the mouse handlers for
            /// hit-testing; both stay empty, and so contain no point, until the first paint.
            /// </summary>
            private RectangleF m_trackerRect1 = RectangleF.Empty;
            private RectangleF m_trackerRect2 = RectangleF.Empty;
            /// <summary>
            /// Hover flags set by mouse moves while no drag is in progress; they pick the hot image
            /// and the tooltip text.
            /// </summary>
            private bool m_MouseOverTracker1;
            private bool m_MouseOverTracker2;

            /// <summary>
            /// Distance along the track from the handle's leading edge to the point where the drag
            /// started; SetValueFromPosition subtracts it so the grabbed point stays under the
            /// pointer.
            /// </summary>
            private float m_mouseStartPos = -1;
            private bool m_showValueTooltip;

            private TrackbarSelection m_selection;
            private TrackbarStyle m_style;

            private ToolTip m_tooltip;
            /// <summary>
            /// True from a press on a handle until mouse up; while set, mouse moves drag the
            /// selected handle instead of updating the hover flags.
            /// </summary>
            private bool m_leftButtonDown;

        #endregion

        #region Event Handling Methods        
            /// <summary>
            /// Clones each of the three base images and rotates the clones three ways, so painting
            /// never has to rotate images. ValidateTrackerSize is called between the plain and hot
            /// sets because it needs m_tracker, m_trackerR180 and m_trackerR270 to exist already.
            /// </summary>
            private void InitTracker()
            {
                // Original Tracker
                m_tracker = Trackbar.Graphics.Tracker;

                // Rotate image
                m_trackerR90 = (Image)m_tracker.Clone();
                m_trackerR90.RotateFlip(RotateFlipType.Rotate90FlipNone);

                // Rotate 2
                m_trackerR180 = (Image)m_tracker.Clone();
                m_trackerR180.RotateFlip(RotateFlipType.Rotate180FlipNone);

                // Rotate 3
                m_trackerR270 = (Image)m_tracker.Clone();
                m_trackerR270.RotateFlip(RotateFlipType.Rotate270FlipNone);

                // Obtains dimensions depending of the style
                ValidateTrackerSize();

                // Hot Tracker
                m_trackerHot = Trackbar.Graphics.TrackerHot;
                // Hot Rotate image
                m_trackerHotR90 = (Image)m_trackerHot.Clone();
                m_trackerHotR90.RotateFlip(RotateFlipType.Rotate90FlipNone);

                // Hot Rotate 2
                m_trackerHotR180 = (Image)m_trackerHot.Clone();
                m_trackerHotR180.RotateFlip(RotateFlipType.Rotate180FlipNone);

                // Hot Rotate 3
                m_trackerHotR270 = (Image)m_trackerHot.Clone();
                m_trackerHotR270.RotateFlip(RotateFlipType.Rotate270FlipNone);

                //Selected Tracker
                m_trackerSelected = Trackbar.Graphics.TrackerSelected;
                // Selected Rotate image
                m_trackerSelectedR90 = (Image)m_trackerSelected.Clone();
                m_trackerSelectedR90.RotateFlip(RotateFlipType.Rotate90FlipNone);

                // Selected Rotate 2
                m_trackerSelectedR180 = (Image)m_trackerSelected.Clone();
                m_trackerSelectedR180.RotateFlip(RotateFlipType.Rotate180FlipNone);

                // Selected Rotate 3
                m_trackerSelectedR270 = (Image)m_trackerSelected.Clone();
                m_trackerSelectedR270.RotateFlip(RotateFlipType.Rotate270FlipNone);

                this.m_tooltip = new ToolTip();
            }

            /// <summary>
            /// Value style takes the size of the 270-degree image, which is the base image with
            /// width and height swapped, so a 12x10 base gives 10x12. Range style stacks two
            /// handles across the track, so a 10x12 base gives 10x24, because a 180-degree turn
            /// keeps the size. Any other style value leaves m_trackerSize unchanged.
            /// </summary>
            private void ValidateTrackerSize()
            {
                switch (m_style)
                {
                    case TrackbarStyle.Value:
                        m_trackerSize = m_trackerR270.Size; // This is because is the shorter tracker size (width)
                        break;
                    case TrackbarStyle.Range:
                        m_trackerSize = new Size(m_tracker.Size.Width, m_tracker.Size.Height + m_trackerR180.Size.Height);
                        break;
                }
            }

            /// <summary>
            /// Tracker1 wins when both flags are set, as when the two handles overlap. Each call
            /// goes through the Selection setter, so SelectionChanged fires only on an actual
            /// change.
            /// </summary>
            private void ProcessSelection(bool tracker1, bool tracker2)
            {
                if (tracker1)
                    Selection = TrackbarSelection.Tracker1;
                else if (tracker2)
                    Selection = TrackbarSelection.Tracker2;
                else
                    Selection = TrackbarSelection.None;
            }

            /// <summary>
            /// The text is the hovered handle's value, or empty when no handle is hovered, and it
            /// is written only when it differs from what is shown, so moving within one handle does
            /// not reassign it on every move.
            /// </summary>
            private void ProcessTooltip()
            {
                // Show text tip
                if (this.m_showValueTooltip)
                {
                    string value = String.Empty;
                    if (m_MouseOverTracker1)
                        value = m_range.Value1.ToString();
                    else if (m_MouseOverTracker2)
                        value = m_range.Value2.ToString();

                    if (this.m_tooltip.GetToolTip(this) != value)
                        this.m_tooltip.SetToolTip(this, value);
                }
            }
        #endregion

        #region Events & Overrides Methods
        /// <summary>
        /// Only the left button acts. A press on a handle selects it and starts a drag; a press
        /// elsewhere selects a handle by band half and jumps its value to the pointer at once. The
        /// hit test uses the rectangles from the last paint.
        /// </summary>
        protected override void OnMouseDown(MouseEventArgs e)
        {
            if (e.Button == MouseButtons.Left)
            {
                // Double checking of clicked tracker
                PointF pos = new PointF(e.X, e.Y);

                bool tracker1 = m_trackerRect1.Contains(pos);
                bool tracker2 = m_trackerRect2.Contains(pos);

                if (tracker1 || tracker2) // cross check of mouse position
                {
                    ProcessSelection(tracker1, tracker2);

                    // if left button is still pressed... don't update
                    if (!this.m_leftButtonDown)
                    {
                        this.m_leftButtonDown = true;
                        // Capturing the mouse keeps OnMouseMove and OnMouseUp arriving while the
                        // pointer is dragged outside the control.
                        this.Capture = true;
                        switch (m_orientation)
                        {
                            case Orientation.Horizontal:
                                // This records where inside the handle the press landed, so the
                                // handle does not jump to put its edge under the pointer. The
                                // handle is the one found under the press point.
                                m_mouseStartPos = pos.X - (tracker1 ? m_trackerRect1.X : m_trackerRect2.X);
                                break;
                            case Orientation.Vertical:
                                m_mouseStartPos = pos.Y - (tracker1 ? m_trackerRect1.Y : m_trackerRect2.Y);
                                break;
                        }
                    }
                }
                else  // user clicks on void
                {
                    int trackBarHeight = TrackbarHeight;
                    switch (m_orientation)
                    {
                        case Orientation.Horizontal:
                            // A click away from both handles picks a handle by which half of the
                            // band was hit: the upper or left half selects Tracker1 and the lower
                            // or right half selects Tracker2 (Tracker1 in Value style). For a band height of 38, 3..18
                            // selects Tracker1, 19..35 selects Tracker2, and the 2-pixel edges
                            // select none.
                            tracker1 = (e.Y > 2 && e.Y < trackBarHeight / 2);
                            tracker2 = (e.Y >= trackBarHeight / 2 && e.Y < trackBarHeight - 2);
                            break;
                        case Orientation.Vertical:
                            tracker1 = (e.X > 2 && e.X < trackBarHeight / 2);
                            tracker2 = (e.X >= trackBarHeight / 2 && e.X < trackBarHeight - 2);
                            break;
                    }
                    // In Value style the lower half also selects Tracker1, since there is no
                    // second handle. SetValueFromPosition writes Value1 in Value style even when
                    // the click landed in an edge strip and selected nothing, but in Range style
                    // it stores nothing without a selection.
                    ProcessSelection(tracker1 || (m_style == TrackbarStyle.Value && tracker2), tracker2);
                    // Half the handle width as the grab offset centres the handle on the pointer:
                    // a width of 16 gives an offset of 8, and a width of 15 gives 7 by integer
                    // division.
                    SetValueFromPosition(pos, m_trackerSize.Width / 2); // The point is the center of the tracker
                }
                // Repaints so the new selection image and handle rectangles appear;
                // SetValueFromPosition does not invalidate by itself.
                this.Invalidate();
            }
            base.OnMouseDown(e);
        }

        /// <summary>
        /// Each move either drags or updates hover, never both: during a drag the hover flags keep
        /// their last values. Every move repaints and refreshes the tooltip.
        /// </summary>
        protected override void OnMouseMove(MouseEventArgs e)
        {
            PointF pos = new PointF(e.X, e.Y);

            if (this.m_leftButtonDown)
            {
                SetValueFromPosition(pos, m_mouseStartPos);
            }
            else
            {
                // Mouse over tracker evaluation
                m_MouseOverTracker1 = m_trackerRect1.Contains(pos);
                m_MouseOverTracker2 = m_trackerRect2.Contains(pos);
            }
            Invalidate();
            this.ProcessTooltip();

            base.OnMouseMove(e);
        }

        /// <summary>
        /// Ends any drag for any button, clears hover and releases capture; the next move
        /// recomputes the hover flags.
        /// </summary>
        protected override void OnMouseUp(MouseEventArgs e)
        {
            // Reset the over tracker
            m_MouseOverTracker1 = m_MouseOverTracker2 = false;
            this.m_leftButtonDown = false;
            this.Capture = false;
            base.OnMouseUp(e);
        }

        /// <summary>
        /// Repaints so hot images go back to the normal or selected ones.
        /// </summary>
        protected override void OnMouseLeave(EventArgs e)
        {
            // Reset the is clicked of trackers
            m_MouseOverTracker1 = m_MouseOverTracker2 = false;
            Invalidate();

            base.OnMouseLeave(e);
        }

        /// <summary>
        /// The focus rectangle is drawn only while Focused, so losing focus must repaint to remove
        /// it.
        /// </summary>
        protected override void OnLostFocus(EventArgs e)
        {
            Invalidate();
            base.OnLostFocus(e);
        }

        /// <summary>
        /// Repaints so OnPaint draws the focus rectangle.
        /// </summary>
        protected override void OnGotFocus(EventArgs e)
        {
            Invalidate();
            base.OnGotFocus(e);
        }

        /// <summary>
        /// Takes focus on click so the arrow, page, Home and End keys reach ProcessCmdKey.
        /// </summary>
        protected override void OnClick(EventArgs e)
        {
            Focus();
            Invalidate();
            base.OnClick(e);
        }

            /// <summary>
            /// Acts only on the two message codes checked here. keyData includes modifier flags, so
            /// only unmodified keys match the cases and the rest fall through to the base.
            /// Returning true marks the key as handled, so it is not used for focus navigation.
            /// </summary>
            protected override bool ProcessCmdKey(ref Message msg, Keys keyData)
            {
                if (msg.Msg == 0x100 || msg.Msg == 0x104)
                {
                    switch (keyData)
                    {
                        // Down and Left lower the value and Up and Right raise it, so in Vertical
                        // orientation Up moves the handle up, because painting puts Minimum at the
                        // bottom.
                        case Keys.Left:
                        case Keys.Down:
                            Decrement(m_smallChange);
                            return true;
                        case (Keys.Up):
                        case Keys.Right:
                            Increment(m_smallChange);
                            return true;

                        // PageUp lowers the value and PageDown raises it, each by LargeChange.
                        case Keys.PageUp:
                            Decrement(m_largeChange);
                            return true;
                        case Keys.PageDown:
                            Increment(m_largeChange);
                            return true;

                        // Stepping by the full span reaches Minimum or Maximum from any in-range
                        // value because Decrement and Increment clamp: with range 0..100 and
                        // Value1 40, Home steps by 100 to -60 and stores 0.
                        case Keys.Home:
                            Decrement(m_maximum - m_minimum);
                            return true;
                        case Keys.End:
                            Increment(m_maximum - m_minimum);
                            return true;
                    }
                }
                return base.ProcessCmdKey(ref msg, keyData);
            }

        /// <summary>
        /// Lays out the band across the track in order: top or left ticks, then the handle strip
        /// with the track line and range bar, then bottom or right ticks, advancing xy by each
        /// part's thickness. Along the track each value maps linearly onto rect minus one handle
        /// length, so Minimum puts the handle's leading edge at the inner margin and Maximum puts
        /// its trailing edge at the far margin. The handle rectangles stored here feed the next
        /// mouse hit test.
        /// </summary>
        protected override void OnPaint(PaintEventArgs e)
        {
            // fill background
            Brush back = new SolidBrush(this.BackColor);
            RectangleF clientRect = ClientRectangle;
            e.Graphics.FillRectangle(back, clientRect);
            back.Dispose();

            // Inner area left after removing m_indent on every side; all positions along the track
            // are measured inside it.
            Rectangle rect = Rectangle.Inflate(ClientRectangle, -m_indent, -m_indent);
            float xy = 0f;
            RectangleF drawRect;

            if (m_orientation == Orientation.Horizontal)
            {
            #region HORIZONTAL
                xy = m_indent;

                // Draw ticks (rectangle for ticks drawing)
                if (m_tickStyle == TickStyle.TopLeft || m_tickStyle == TickStyle.Both)
                {
                    drawRect = new RectangleF(rect.Left, xy, rect.Width, m_tickHeight);
                    // The tick row is shortened by half a handle at each end, so the first and
                    // last ticks line up with the handle centres at Minimum and Maximum.
                    drawRect.Inflate(-m_trackerSize.Width / 2, 0);
                    xy += m_tickHeight + 1;
                    DrawTickLine(e.Graphics, drawRect, m_tickFrequency, m_minimum, m_maximum, m_tickColor, m_orientation);
                }

                // Calculate position

                float currX1 = 0, currX2 = 0;
                switch (m_style)
                {
                    case TrackbarStyle.Value:
                        // With Width 200 (inner width 188), handle width 16, range 0..100 and
                        // Value1 50, this gives 172 * 50 / 100 + 6 = 92. When Minimum equals
                        // Maximum the division would be by zero, so the handle is parked at the
                        // left.
                        if (m_maximum == m_minimum)
                            currX1 = rect.Left;
                        else
                            currX1 = (rect.Width - m_trackerSize.Width) * (m_range.Value1 - m_minimum) / (m_maximum - m_minimum) + rect.Left;
                        m_trackerRect1 = new RectangleF(currX1, xy, m_trackerSize.Width, m_trackerSize.Height);
                        break;

                    case TrackbarStyle.Range:
                        if (m_maximum == m_minimum)
                            currX1 = currX2 = rect.Left;
                        else
                        {
                            currX1 = (rect.Width - m_trackerSize.Width) * (m_range.Value1 - m_minimum) / (m_maximum - m_minimum) + rect.Left;
                            currX2 = (rect.Width - m_trackerSize.Width) * (m_range.Value2 - m_minimum) / (m_maximum - m_minimum) + rect.Left;
                        }
                        // Range style splits the handle strip: Tracker1 takes the upper half and
                        // Tracker2 the lower half, the same rectangles the mouse handlers test.
                        m_trackerRect1 = new RectangleF(currX1, xy, m_trackerSize.Width, m_trackerSize.Height / 2);
                        m_trackerRect2 = new RectangleF(currX2, xy + m_trackerSize.Height / 2, m_trackerSize.Width, m_trackerSize.Height / 2);
                        break;
                }

                // Draw track line
                drawRect = new RectangleF(rect.Left, xy + m_trackerSize.Height / 2 - m_trackLineWidth / 2, rect.Width, m_trackLineWidth);
                DrawTrackLine(e.Graphics, drawRect);

                // The bar starts at the centre of the leftmost handle and spans the gap between
                // the two handle lefts, so it joins the two centres whichever value is larger; it
                // is inset 1 pixel inside the track outline.
                drawRect = new RectangleF((m_trackerRect1.Left < m_trackerRect2.Left ? m_trackerRect1.Left : m_trackerRect2.Left) + m_trackerSize.Width / 2 + 1, drawRect.Top + 1,
                                          Math.Abs(m_trackerRect2.Left - m_trackerRect1.Left), drawRect.Height - 1);

                DrawRangeBar(e.Graphics, drawRect);

                // Moves past the handle strip so the second tick row sits below it.
                xy += (int)m_trackerSize.Height;

                // Draw ticks#2
                if (m_tickStyle == TickStyle.BottomRight || m_tickStyle == TickStyle.Both)
                {
                    drawRect = new RectangleF(rect.Left, xy, rect.Width, m_tickHeight);
                    drawRect.Inflate(-m_trackerSize.Width / 2, 0);
                    xy += m_tickHeight;
                    DrawTickLine(e.Graphics, drawRect, m_tickFrequency, m_minimum, m_maximum, m_tickColor, m_orientation);
                }
            #endregion
            }
            else // VERTICAL
            {
            #region VERTICAL                           
                // Same layout turned sideways: xy now runs left to right across the track, and
                // values run from bottom to top, so Minimum is at the bottom.
                xy = m_indent;

                // Draw ticks (rectangle for ticks drawing)
                if (m_tickStyle == TickStyle.TopLeft || m_tickStyle == TickStyle.Both)
                {
                    drawRect = new RectangleF(xy, rect.Top, m_tickHeight, rect.Height);
                    drawRect.Inflate(0, -m_trackerSize.Width / 2);
                    xy += m_tickHeight + 1;
                    DrawTickLine(e.Graphics, drawRect, m_tickFrequency, m_minimum, m_maximum, m_tickColor, m_orientation);
                }

                // Calculate position
                float currY1 = 0, currY2 = 0;
                switch (m_style)
                {
                    case TrackbarStyle.Value:
                        // currY is the distance above the bottom of rect; the handle's Top is
                        // rect.Bottom - currY - handle length, and the rectangle's width and
                        // height swap because m_trackerSize is measured along and across the
                        // track.
                        if (m_maximum == m_minimum)
                            currY1 = rect.Top;
                        else
                            currY1 = (rect.Height - m_trackerSize.Width) * (m_range.Value1 - m_minimum) / (m_maximum - m_minimum);
                        m_trackerRect1 = new RectangleF(xy, rect.Bottom - currY1 - m_trackerSize.Width, m_trackerSize.Height, m_trackerSize.Width);
                        break;
                    case TrackbarStyle.Range:
                        if (m_maximum == m_minimum)
                            currY1 = currY2 = rect.Top;
                        else
                        {
                            currY1 = (rect.Height - m_trackerSize.Width) * (m_range.Value1 - m_minimum) / (m_maximum - m_minimum);
                            currY2 = (rect.Height - m_trackerSize.Width) * (m_range.Value2 - m_minimum) / (m_maximum - m_minimum);
                        }
                        // Tracker1 takes the left half of the strip and Tracker2 the right half.
                        m_trackerRect1 = new RectangleF(xy, rect.Bottom - currY1 - m_trackerSize.Width, m_trackerSize.Height / 2, m_trackerSize.Width);
                        m_trackerRect2 = new RectangleF(xy + m_trackerSize.Height / 2, rect.Bottom - currY2 - m_trackerSize.Width, m_trackerSize.Height / 2, m_trackerSize.Width);
                        break;
                }

                // Draw track line
                drawRect = new RectangleF(xy + m_trackerSize.Height / 2 - m_trackLineWidth / 2, rect.Top, m_trackLineWidth, rect.Height);
                DrawTrackLine(e.Graphics, drawRect);
                // Range bar between the two handle centres along the vertical track, inset 1 pixel
                // inside the track outline.
                drawRect = new RectangleF(drawRect.Left + 1, (m_trackerRect1.Top < m_trackerRect2.Top ? m_trackerRect1.Top : m_trackerRect2.Top) + m_trackerSize.Width / 2 + 1,
                                          drawRect.Width - 1, Math.Abs(m_trackerRect2.Top - m_trackerRect1.Top));
                DrawRangeBar(e.Graphics, drawRect);

                xy += (int)m_trackerSize.Height;

                // Draw ticks#2
                if (m_tickStyle == TickStyle.BottomRight || m_tickStyle == TickStyle.Both)
                {
                    drawRect = new RectangleF(xy, rect.Top, m_tickHeight, rect.Height);
                    drawRect.Inflate(0, -m_trackerSize.Width / 2);
                    xy += m_tickHeight;
                    DrawTickLine(e.Graphics, drawRect, m_tickFrequency, m_minimum, m_maximum, m_tickColor, m_orientation);
                }
            #endregion
            }

            // skip
            if (m_maximum == m_minimum)
            {
                // With Minimum equal to Maximum, painting stops before the handles and the focus
                // rectangle; DrawTickLine has already returned early, so no ticks are drawn
                // either.
                DrawBorder(e.Graphics);
                return;
            }

            // Draw tracker on the best layer position
            this.DrawTracker(e.Graphics);

            // Draw border
            DrawBorder(e.Graphics);

            // focused rectangle
            if (Focused)
            {
                // The focus rectangle covers only the band, TrackbarHeight thick from the near
                // edge and inset 2 pixels, not the whole client area.
                Rectangle controlArea = ClientRectangle;
                if (Orientation == Orientation.Horizontal)
                    controlArea.Height = this.TrackbarHeight; 
                else
                    controlArea.Width = this.TrackbarHeight;

                ControlPaint.DrawFocusRectangle(e.Graphics, Rectangle.Inflate(controlArea, -2, -2));                
            }
        }

        /// <summary>
        /// Outlines the track; taking 1 off width and height keeps the right and bottom edges
        /// inside drawRect, since DrawRectangle covers one pixel past its size.
        /// </summary>
        private void DrawTrackLine(Graphics g, RectangleF drawRect)
        {
            g.DrawRectangle(new Pen(m_trackLineColor), drawRect.X, drawRect.Y, drawRect.Width - 1, drawRect.Height - 1);
        }

        /// <summary>
        /// Fills the range bar in RangeBarColor, one pixel short of drawRect on the right and
        /// bottom.
        /// </summary>
        private void DrawRangeBar(Graphics g, RectangleF drawRect)
        {
            g.FillRectangle(new SolidBrush(m_rangeBarColor), drawRect.X, drawRect.Y, drawRect.Width - 1, drawRect.Height - 1);
        }

        /// <summary>
        /// Picks each handle's image in this order: hot if hovered, else selected if it is the
        /// selected handle, else normal. Value style uses the unrotated images in either
        /// orientation and has no selected look; Range style uses images turned 180 degrees apart
        /// for the two handles.
        /// </summary>
        private void DrawTracker(Graphics g)
        {
            switch (m_style)
            {
                case TrackbarStyle.Value:
                    if (m_MouseOverTracker1)
                        g.DrawImage(m_trackerHot, m_trackerRect1);
                    else
                        g.DrawImage(m_tracker, m_trackerRect1);
                    break;
                case TrackbarStyle.Range:
                    switch (m_orientation)
                    {
                        case Orientation.Horizontal:
                            if (m_MouseOverTracker1)
                                g.DrawImage(m_trackerHot, m_trackerRect1);
                            else if (m_selection == TrackbarSelection.Tracker1)
                                g.DrawImage(m_trackerSelected, m_trackerRect1);
                            else
                                g.DrawImage(m_tracker, m_trackerRect1);
                            if (m_MouseOverTracker2)
                                g.DrawImage(m_trackerHotR180, m_trackerRect2);
                            else if (m_selection == TrackbarSelection.Tracker2)
                                g.DrawImage(m_trackerSelectedR180, m_trackerRect2);
                            else
                                g.DrawImage(m_trackerR180, m_trackerRect2);
                            break;
                        case Orientation.Vertical:
                            if (m_MouseOverTracker1)
                                g.DrawImage(m_trackerHotR270, m_trackerRect1);
                            else if (m_selection == TrackbarSelection.Tracker1)
                                g.DrawImage(m_trackerSelectedR270, m_trackerRect1);
                            else
                                g.DrawImage(m_trackerR270, m_trackerRect1);
                            if (m_MouseOverTracker2)
                                g.DrawImage(m_trackerHotR90, m_trackerRect2);
                            else if (m_selection == TrackbarSelection.Tracker2)
                                g.DrawImage(m_trackerSelectedR90, m_trackerRect2);
                            else
                                g.DrawImage(m_trackerR90, m_trackerRect2);
                            break;
                    }
                    break;
            }
        }

        /// <summary>
        /// Draws numeric labels at the positions where DrawTickLine puts ticks. count is the number
        /// of tickFrequency steps that fit strictly inside the span: for 0..100 with frequency 10,
        /// 100 / 10 = 10, and the exact fit lowers it to 9, giving labels 0 to 90 in the loop plus
        /// a final label for Maximum at the far end. With frequency 30 count stays 3, giving 0, 30,
        /// 60, 90 and then 100.
        /// </summary>
        private void DrawTickTextLine(Graphics g, RectangleF drawRect, int tickFrequency, int minimum, int maximum, Color foreColor, Font font, Orientation orientation)
        {
            if (maximum == minimum)
                return;
            int count = (maximum - minimum) / tickFrequency;
            if ((maximum - minimum) % tickFrequency == 0)
                --count;

            // Centre alignment on both axes makes each DrawString point the middle of its label,
            // so each label centres on its tick.
            StringFormat sf = new StringFormat();
            sf.FormatFlags = StringFormatFlags.NoWrap;
            sf.LineAlignment = StringAlignment.Center;
            sf.Alignment = StringAlignment.Center;
            sf.Trimming = StringTrimming.EllipsisCharacter;
            sf.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.Show;

            // для рисования текста
            Brush textBrush = new SolidBrush(foreColor);
            // строка отображаемого значения
            string s;

            if (m_orientation == Orientation.Horizontal) // HORIZONTAL
            {
                float width = (float)drawRect.Width * tickFrequency / (maximum - minimum);
                for (int i = 0; i <= count; i++)
                {
                    s = Convert.ToString(m_minimum + tickFrequency * i, 10);
                    g.DrawString(s, font, textBrush, drawRect.Left + width * i, drawRect.Top + drawRect.Height / 2, sf);
                }
                // последний текст
                s = Convert.ToString(m_maximum, 10);
                g.DrawString(s, font, textBrush, drawRect.Right, drawRect.Top + drawRect.Height / 2, sf);
            }
            else // VERTICAL
            {
                // Vertical labels count up from the bottom, matching the value direction used by
                // OnPaint.
                float height = (float)drawRect.Height * tickFrequency / (maximum - minimum);
                for (int i = 0; i <= count; i++)
                {
                    s = Convert.ToString(m_minimum + tickFrequency * i, 10);
                    g.DrawString(s, font, textBrush, drawRect.Left + drawRect.Width / 2, drawRect.Bottom - height * i, sf);
                }

                // последний текст
                s = Convert.ToString(m_maximum, 10);
                g.DrawString(s, font, textBrush, drawRect.Left + drawRect.Width / 2, drawRect.Top, sf);
            }
        }

        /// <summary>
        /// Spacing is the row length times tickFrequency over the span, so a 156-pixel row with
        /// frequency 10 and range 0..100 puts a tick every 15.6 pixels. The loop draws ticks at
        /// Minimum and at each full step short of Maximum, and the far end is drawn separately, so
        /// an exact fit does not draw that end twice.
        /// </summary>
        private void DrawTickLine(Graphics g, RectangleF drawRect, int tickFrequency, int minimum, int maximum, Color tickColor, Orientation orientation)
        {
            if (maximum == minimum)
                return;
            Pen tickPen = new Pen(tickColor, 1);
            float interval;
            int count = (maximum - minimum) / tickFrequency;
            if ((maximum - minimum) % tickFrequency == 0)
                --count;

            if (m_orientation == Orientation.Horizontal)
            {
                interval = (float)drawRect.Width * tickFrequency / (maximum - minimum);
                for (int i = 0; i <= count; i++)
                    g.DrawLine(tickPen, drawRect.Left + interval * i, drawRect.Top, drawRect.Left + interval * i, drawRect.Bottom);

                g.DrawLine(tickPen, drawRect.Right, drawRect.Top, drawRect.Right, drawRect.Bottom);
            }
            else
            {
                interval = (float)drawRect.Height * tickFrequency / (maximum - minimum);
                for (int i = 0; i <= count; i++)
                    g.DrawLine(tickPen, drawRect.Left, drawRect.Bottom - interval * i, drawRect.Right, drawRect.Bottom - interval * i);

                g.DrawLine(tickPen, drawRect.Left, drawRect.Top, drawRect.Right, drawRect.Top);
            }
        }

        private void DrawBorder(Graphics g)
        {
        }

        /// <summary>
        /// Turns a pointer position into an offset from Minimum, where trackerPosition is how far
        /// into the handle the pointer sits. Past the far margin gives the full span and before the
        /// near margin gives 0; in between, the handle's leading edge maps linearly over Width
        /// minus both indents minus one handle length, rounded to nearest. With Width 200, indent
        /// 6, handle 16, range 0..100, pointer X 100 and offset 8: (100 - 6 - 8) * 100 / 172 = 50,
        /// and 50.5 truncates to 50.
        /// </summary>
        private void SetValueFromPosition(PointF currentPoint, float trackerPosition)
        {
            int posY = 0;
            switch (m_orientation)
            {
                case Orientation.Horizontal:
                    if (currentPoint.X + m_trackerSize.Width - trackerPosition >= Width - m_indent)
                        posY = m_maximum - m_minimum;
                    else if (currentPoint.X - trackerPosition <= m_indent)
                        posY = 0;
                    else
                        posY = (int)((currentPoint.X - m_indent - trackerPosition) * (m_maximum - m_minimum) / (Width - 2 * m_indent - m_trackerSize.Width) + 0.5);
                    break;
                // Vertical runs the other way: the bottom margin gives 0 and the top margin gives
                // the full span, and the middle result is flipped by subtracting it from the span.
                case Orientation.Vertical:
                    if (currentPoint.Y + m_trackerSize.Width - trackerPosition >= Height - m_indent)
                        posY = 0;
                    else if (currentPoint.Y - trackerPosition <= m_indent)
                        posY = m_maximum - m_minimum;
                    else
                    {
                        posY = (int)((currentPoint.Y - m_indent - trackerPosition) * (m_maximum - m_minimum) / (Height - 2 * m_indent - m_trackerSize.Width) + 0.5);
                        posY = m_maximum - m_minimum - posY;
                    }
                    break;
            }

            Range oldRange = m_range;
                        
            // Value style writes Value1; Range style writes only the selected handle's value, so
            // with no selection a press or drag stores nothing. This method does not repaint, so
            // its callers invalidate.
            switch (m_style)
            {
                case TrackbarStyle.Value:
                    m_range.Value1 = m_minimum + posY;
                    break;
                case TrackbarStyle.Range:
                    if (m_selection == TrackbarSelection.Tracker1)
                        m_range.Value1 = m_minimum + posY;
                    else if (m_selection == TrackbarSelection.Tracker2)
                        m_range.Value2 = m_minimum + posY;
                    break;
            }
            if (oldRange.Value1 != m_range.Value1 || oldRange.Value2 != m_range.Value2) 
                this.OnValueChanged();
        }
        #endregion
    }
}
