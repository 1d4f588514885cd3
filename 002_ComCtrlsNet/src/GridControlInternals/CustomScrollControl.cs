using System;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using System.ComponentModel;

namespace ComCtrlsNet.GridControlInternals
{
	public class CustomScrollControl : System.Windows.Forms.Control
	{
		private System.ComponentModel.Container components = null;
		protected VScrollBarEx _vScroll;
		protected HScrollBarEx _hScroll;
		protected Panel _bottomRightPanel;
		#region Constructor, components etc.
		public CustomScrollControl()
		{
			InitializeComponent();

			this.BackColor = SystemColors.Window;

			InitializeScrollBars();

			// Painting is done by the control itself into a back buffer, which avoids flicker on
			// scroll-driven repaints.
			SetStyle(ControlStyles.UserPaint, true);
			SetStyle(ControlStyles.AllPaintingInWmPaint, true);
			SetStyle(ControlStyles.DoubleBuffer, true);

			// Both bars start as Automatic. The bars are not laid out until DocumentAreaSize,
			// Zoom, a visibility or a subclass calls RefreshScrollBars.
			_hScrollVisibility = ScrollBarVisibilities.Automatic;
			_vScrollVisibility = ScrollBarVisibilities.Automatic;
		}

		/// <summary>
		/// Set things up here.
		/// </summary>
		private void InitializeScrollBars()
		{
			//
			// _vScroll
			//
			this._vScroll = new VScrollBarEx();
			this._vScroll.ValueChanged += new System.EventHandler(this.VScroll_Change);
			this._vScroll.Visible = false;
			// LargeChange 1 with Maximum 0 allows only Value 0 until RefreshScrollBars sets real
			// ranges and layout.
			this._vScroll.LargeChange = 1;
			this._vScroll.Location = new System.Drawing.Point(this.ClientRectangle.Width - SystemInformation.VerticalScrollBarWidth, 0);
			this._vScroll.Maximum = 0;
			this._vScroll.Name = "_vScroll";
			this._vScroll.Size = new System.Drawing.Size(SystemInformation.HorizontalScrollBarHeight, this.ClientRectangle.Height - SystemInformation.HorizontalScrollBarHeight);
			this.Controls.Add(this._vScroll);
			this._vScroll.TabStop = false;
			//
			// _hScroll
			//
			this._hScroll = new HScrollBarEx();
			this._hScroll.ValueChanged += new System.EventHandler(this.HScroll_Change);
			this._hScroll.Visible = false;
			this._hScroll.LargeChange = 1;
			this._hScroll.Location = new System.Drawing.Point(0, this.ClientRectangle.Height - SystemInformation.HorizontalScrollBarHeight);
			this._hScroll.Maximum = 0;
			this._hScroll.Name = "_hScroll";
			this._hScroll.Size = new System.Drawing.Size(this.ClientRectangle.Width - SystemInformation.VerticalScrollBarWidth, SystemInformation.VerticalScrollBarWidth);
			this.Controls.Add(this._hScroll);
			this._hScroll.TabStop = false;

			//
			// _bottomRightPanel
			//
			this._bottomRightPanel = new Panel();
			this._bottomRightPanel.BackColor = Color.FromKnownColor(KnownColor.Control);
			this._bottomRightPanel.Visible = false;
			this._bottomRightPanel.Location = new System.Drawing.Point(this.ClientRectangle.Width - SystemInformation.VerticalScrollBarWidth, this.ClientRectangle.Height - SystemInformation.HorizontalScrollBarHeight);
			this._bottomRightPanel.Name = "_bottomRightPanel";
			this._bottomRightPanel.Size = new System.Drawing.Size(SystemInformation.VerticalScrollBarWidth, SystemInformation.HorizontalScrollBarHeight);
			this.Controls.Add(this._bottomRightPanel);
			this._bottomRightPanel.TabStop = false;
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null) 
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify 
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.Name = "CustomScrollControl";
			this.Size = new System.Drawing.Size(232, 304);

		}
		#endregion

		#endregion
		#region Used size properties
		/// <summary>
		/// Gets the area in which we're actually working. this is like the client area, 
		/// but without scrollbars (if placed at the lower and right edges).
		/// </summary>
		public virtual Rectangle WorkingArea
		{
			get 
			{
				Rectangle r = this.ClientRectangle;
				if (_hScroll != null && _hScroll.Visible)
					r.Height = Math.Max(0, this.ClientRectangle.Height - _hScroll.Height);
				if (_vScroll != null && _vScroll.Visible)
					r.Width = Math.Max(0, this.ClientRectangle.Width - _vScroll.Width);
				return r;
			}
		}

		/// <summary>
		/// Gets the area, that the user can scroll through (the lower right rectangle).
		/// this is the area, that is available to display the drawing.
		/// </summary>
		public virtual Rectangle ScrollableArea
		{
			get 
			{
				return WorkingArea;
			}
		}
		private Size _docAreaSize = new Size(0,0);
		/// <summary>
		/// The size of the area that this control represents. Places the scrollbar values accordingly.
		/// </summary>
		public virtual Size DocumentAreaSize
		{
			get 
			{
				return _docAreaSize;
			}
			set 
			{
				_docAreaSize = value; 
				// Every assignment re-runs visibility and layout, even when the size is unchanged.
				RefreshScrollBars();
			}
		}

		/// <summary>
		/// Stores an optional Zoom factor for scaled display.
		/// </summary>
		protected int _zoom = 100;

		/// <summary>
		/// Scale all things...
		/// </summary>
		public int Zoom
		{
			get 
			{
				return _zoom;
			}
			set 
			{ 
				// Zoom is a percentage, where 100 is 1:1. It is used as a divisor in
				// RefreshScrollBars, so 0 is not allowed.
				_zoom = value;
				Invalidate(WorkingArea);
				// Refresh paints synchronously before the bars are re-evaluated for the new scale.
				Refresh();
				RefreshScrollBars();

			} // Zoom
		}
		#endregion

		#region Virtual and new scroll positions
		/// <summary>
		/// Convenience property to return the scroll position point of the scrollbar (always up/left with positive values).
		/// </summary>
		public virtual Point ScrollPosition
		{
			get 
			{
				Point pos = Point.Empty;
				if (_hScroll != null)
					pos.X = _hScroll.Value;
				if (_vScroll != null)
					pos.Y = _vScroll.Value;
				return pos;
			}
			set 
			{
				bool pos_changed = false;
				if (_hScroll != null && _hScroll.Value != value.X) 
				{
					// Clamp to the highest value a user can reach on a WinForms scroll bar,
					// Maximum - LargeChange + 1. With Maximum 1000 and LargeChange 300, a request
					// for 900 becomes 701.
					_hScroll.Value = Math.Min(Math.Max(value.X, _hScroll.Minimum), 
						_hScroll.Maximum-_hScroll.LargeChange+1);
					pos_changed = true;
				}
				if (_vScroll != null && _vScroll.Value != value.Y) 
				{
					_vScroll.Value = Math.Min(Math.Max(value.Y, _vScroll.Minimum), 
						_vScroll.Maximum-_vScroll.LargeChange+1);
					pos_changed = true;
				}
				// ValueChanged on each bar also raises ScrollPositionChanged through
				// VScroll_Change and HScroll_Change.
				if (pos_changed)
					OnScrollPositionChanged(EventArgs.Empty);
			}
		}

		/// <summary>
		/// Scrolls the scroll bar to the minimum, keeping horizontal scroll position as is.
		/// </summary>
		public void ScrollToTop()
		{
			_vScroll.Value = _vScroll.Minimum;
		}

		/// <summary>
		/// Scrolls the scroll bar to the maximum, keeping horizontal scroll position as is.
		/// </summary>
		public void ScrollToBottom()
		{
			// ScrollToBottom uses the same Maximum - LargeChange + 1 clamp that the
			// ScrollPosition setter applies.
			_vScroll.Value = Math.Max(_vScroll.Minimum, _vScroll.Maximum-_vScroll.LargeChange+1);
		}

		/// <summary>
		/// Scrolls the scroll bar to the minimum, keeping vertical scroll position as is.
		/// </summary>
		public void ScrollToLeftEnd()
		{
			_hScroll.Value = _hScroll.Minimum;
		}

		/// <summary>
		/// Scrolls the scroll bar to the maximum, keeping vertical scroll position as is.
		/// </summary>
		public void ScrollToRightEnd()
		{
			_hScroll.Value = Math.Max(_hScroll.Minimum, _hScroll.Maximum-_hScroll.LargeChange+1);
		}
		#endregion

		#region Visibility
		private Size _smallScroll = new Size(1,1);
		/// <summary>
		/// Gets/Sets the movement on each arrow button click of the "small" scroll.
		/// </summary>
		public Size SmallScroll 
		{
			get 
			{
				return _smallScroll;
			}
			set 
			{
				// Zero is accepted. The new step takes effect only at the next RecalcScrollBars.
				if (value.Width >= 0 && value.Height >= 0)
				{
					_smallScroll = value; 
				}
				else
				{
					throw new System.ArgumentOutOfRangeException("SmallScroll",value,"Only positive values are permited");
				}
			}
		}

		/// <summary>
		/// Gets the non-adjustable movement of the "large" scroll (on mouse click until the dragging position).
		/// </summary>
		public Size LargeScroll 
		{
			get 
			{
				// After a recalculation this equals the working area size in pixels.
				return new Size(this._hScroll.LargeChange, this._vScroll.LargeChange);
			}
		}

		/// <summary>
		/// Visibility of the horizontal scroll bar.
		/// </summary>
		public ScrollBarVisibilities HScrollBarVisibility 
		{
			get 
			{
				return _hScrollVisibility;
			}
			set 
			{
				if (_hScrollVisibility != value) 
				{
					_hScrollVisibility = value;
					RefreshScrollBars();
				}
			}
		}
		protected ScrollBarVisibilities _hScrollVisibility;

		/// <summary>
		/// Visibility of the vertical scroll bar.
		/// </summary>
		public ScrollBarVisibilities VScrollBarVisibility 
		{
			get 
			{
				return _vScrollVisibility;
			}
			set 
			{
				if (_vScrollVisibility != value) 
				{			
					_vScrollVisibility = value;
					RefreshScrollBars();
				}
			}
		}
		protected ScrollBarVisibilities _vScrollVisibility;
		#endregion

		#region Scroll bar regulation
		/// <summary>
		/// Updates the horizontal scroll bar regarding the base size and zoom.
		/// </summary>
		protected virtual void RecalcHScrollBar()
		{
			if (_hScroll != null)
			{
				_hScroll.Minimum = 0;
				// Maximum is the document width and LargeChange the visible width, so the thumb
				// shows the visible fraction.
				_hScroll.Maximum = Math.Max(0, this.DocumentAreaSize.Width);
				_hScroll.LargeChange = Math.Max(0, this.WorkingArea.Width);
				_hScroll.SmallChange = Math.Max(0, this.SmallScroll.Width);
				// Scroll to the left
				if (_hScroll.Value + _hScroll.LargeChange > _hScroll.Maximum && _hScroll.Value!=0)
					_hScroll.Value = Math.Max(0, _hScroll.Maximum-_hScroll.LargeChange);
			}
		}

		/// <summary>
		/// Updates the vertical scroll bar regarding the base size and zoom.
		/// </summary>
		protected virtual void RecalcVScrollBar()
		{
			if (_vScroll != null)
			{
				_vScroll.Minimum = 0;
				_vScroll.Maximum = Math.Max(0, this.DocumentAreaSize.Height);
				_vScroll.LargeChange = Math.Max(0, this.WorkingArea.Height);
				_vScroll.SmallChange = Math.Max(0, this.SmallScroll.Height);
				// Scroll to the top
				if (_vScroll.Value + _vScroll.LargeChange > _vScroll.Maximum && _vScroll.Value!=0)
					_vScroll.Value = Math.Max(0, _vScroll.Maximum-_vScroll.LargeChange);
			}
		}

		/// <summary>
		/// Updates both scroll bars regarding the base size and zoom.
		/// </summary>
		protected virtual void RecalcScrollBars()
		{
			RecalcHScrollBar();
			RecalcVScrollBar();
		}

		/// <summary>
		/// Adapts the visibility of the scroll bars and layout. 
		/// </summary>
		protected virtual void RefreshScrollBars()
		{
			if (_hScroll != null && _vScroll != null && _bottomRightPanel != null)
			{
				SizeF szdAvail = this.DocumentAreaSize;
				bool needHScr = false, needVScr = false;
				Rectangle rWork = this.WorkingArea;
				if (_hScroll.Visible) 
					rWork.Height += _hScroll.Height-5;
				if (_vScroll.Visible) 
					rWork.Width += _vScroll.Width-5;
				
				switch (this._hScrollVisibility) 
				{
					case ScrollBarVisibilities.AlwaysVisible:
						needHScr = true;
						switch (this._vScrollVisibility) 
						{
							case ScrollBarVisibilities.AlwaysVisible:
								needVScr = true;
								break;
							case ScrollBarVisibilities.Automatic:
								// A horizontal bar that is always visible takes its height before
								// the vertical need is tested.
								Rectangle rBase = this.ClientRectangle;
								rBase.Height -= _hScroll.Height;
								needVScr = rBase.Height*100/_zoom < szdAvail.Height;
								break;
							case ScrollBarVisibilities.AlwaysHidden:
								needVScr = false;
								break;
						} // switch (VScrollbarVisibility)
						break;
					case ScrollBarVisibilities.Automatic:
						switch (this._vScrollVisibility) 
						{
							case ScrollBarVisibilities.AlwaysVisible:
								needVScr = true;
								// A vertical bar that is always visible takes its width before the
								// horizontal need is tested.
								Rectangle rBase = this.ClientRectangle;
								rBase.Width -= _vScroll.Width;
								needHScr = rBase.Width*100/_zoom < szdAvail.Width;
								break;
							case ScrollBarVisibilities.Automatic:
								// Pixel sizes become document units by integer division at the
								// zoom percentage. A width of 400 at Zoom 200 covers 200 units.
								// Zoom must not be 0 here or this throws DivideByZeroException.
								if (rWork.Width*100/_zoom >= szdAvail.Width 
									&& rWork.Height*100/_zoom >= szdAvail.Height) 
								{
									needHScr = false;
									needVScr = false;
								} 
								else if ((rWork.Width-_vScroll.Width)*100/_zoom >= szdAvail.Width 
									&& rWork.Height*100/_zoom < szdAvail.Height) 
								{
									needHScr = false;
									needVScr = true;
								} 
								else if (rWork.Width*100/_zoom < szdAvail.Width 
									&& (rWork.Height-_hScroll.Height)*100/_zoom >= szdAvail.Height) 
								{
									needHScr = true;
									needVScr = false;
								} 
								else 
								{
									needHScr = true;
									needVScr = true;
								}
								break;
							case ScrollBarVisibilities.AlwaysHidden:
								needVScr = false;
								// With no vertical bar possible, only the width decides.
								needHScr = rWork.Width*100/_zoom < szdAvail.Width;
								break;
						} // switch (VScrollbarVisibility)
						break;

					case ScrollBarVisibilities.AlwaysHidden:
						needHScr = false;
						switch (this._vScrollVisibility) 
						{
							case ScrollBarVisibilities.AlwaysVisible:
								needVScr = true;
								break;
							case ScrollBarVisibilities.Automatic:
								needVScr = rWork.Height*100/_zoom < szdAvail.Height;
								break;
							case ScrollBarVisibilities.AlwaysHidden:
								needVScr = false;
								break;
						} // switch (VScrollbarVisibility)
						break;
				} // switch (HScrollbarVisibility)

				// Layout of scrollbars
				if (needHScr)
				{
					if (needVScr) 
					{
						// Both
						_hScroll.Visible = true;
						_hScroll.Location = new Point(0, ClientRectangle.Height-this._hScroll.Height);
						_hScroll.Width = this.ClientRectangle.Width - _vScroll.Width;
						// Bars are brought to the front so they stay above any child controls
						// added later.
						this._hScroll.BringToFront();
						_vScroll.Visible = true;
						_vScroll.Location = new Point(ClientRectangle.Width-this._vScroll.Width, 0);
						_vScroll.Height = ClientRectangle.Height-this._hScroll.Height;
						this._vScroll.BringToFront();
						_bottomRightPanel.Visible = true;
						// The panel fills the corner square left uncovered where both bars meet.
						_bottomRightPanel.Location = new Point(_hScroll.Right, _vScroll.Bottom);
						_bottomRightPanel.Size = new Size(_vScroll.Width, _hScroll.Height);
						this._bottomRightPanel.BringToFront();
					} 
					else 
					{
						// Only HScrollbar
						_hScroll.Visible = true;
						_hScroll.Location = new Point(0, ClientRectangle.Height-this._hScroll.Height);
						_hScroll.Width = ClientRectangle.Width;
						this._hScroll.BringToFront();
						_vScroll.Visible = false;
						_bottomRightPanel.Visible = false;
					}
				} 
				else 
				{
					if (needVScr) 
					{
						// Only VScrollbar
						_hScroll.Visible = false;
						_vScroll.Visible = true;
						_vScroll.Location = new Point(ClientRectangle.Width-this._vScroll.Width, 0);
						_vScroll.Height = ClientRectangle.Height;
						this._vScroll.BringToFront();
						_bottomRightPanel.Visible = false;
					} 
					else 
					{
						// No scrollbars
						_hScroll.Visible = false;
						// With no bars, the view snaps back to the origin so that no offset is
						// left that the user can no longer scroll away.
						_hScroll.Value = _hScroll.Minimum;
						_vScroll.Visible = false;
						_vScroll.Value = _vScroll.Minimum;
						_bottomRightPanel.Visible = false;
					}
				} // Scrollbar visibility

				// Ranges are set after the layout because LargeChange reads WorkingArea, which
				// depends on the Visible flags just set.
				RecalcScrollBars();
				Invalidate(true);
			} // if scroll bars != null
		} // RefreshScrollBars
		#endregion

		#region Events
		// Event: WorkingAreaChanged
		public event System.EventHandler WorkingAreaChanged;

		/// <summary>
		/// Raises the WorkingAreaChanged event.
		/// </summary>
		protected override void OnLayout(LayoutEventArgs levent)
		{
			base.OnLayout (levent);
			// Raise event?
			if (WorkingAreaChanged != null)
				WorkingAreaChanged(this, EventArgs.Empty);
		}

		/// <summary>
		/// Raises the SizeChanged event.
		/// </summary>
		protected override void OnSizeChanged(EventArgs e)
		{
			base.OnSizeChanged (e);
			RefreshScrollBars();
		}

		/// <summary>
		/// Occurs when the scroll position has changed.
		/// </summary>
		public event EventHandler ScrollPositionChanged;
		/// <summary>
		/// Raises the ScrollPositionChanged event.
		/// </summary>
		protected virtual void OnScrollPositionChanged(EventArgs e)
		{
			// Raise the event
			if (this.ScrollPositionChanged != null)
				ScrollPositionChanged(this, e);
		}

		protected virtual void VScroll_Change(object sender, EventArgs e)
		{
			// Raise event
			OnScrollPositionChanged(e);
			// Update
			Invalidate(WorkingArea);
			Refresh();
		}

		protected virtual void HScroll_Change(object sender, EventArgs e)
		{
			// Raise event
			OnScrollPositionChanged(e);
			// Update
			Invalidate(WorkingArea);
			Refresh();
		}
		#endregion

		#region Mouse interaction
		/// <summary>
		/// Scrolls the content up and down with the mouse wheel.
		/// </summary>
		protected override void OnMouseWheel(MouseEventArgs e)
		{
			base.OnMouseWheel(e);
			// The scroll bar Value setter throws ArgumentOutOfRangeException outside
			// Minimum..Maximum. Any exception from the wheel scroll is swallowed so it never
			// leaves the control.
			try
			{
				// Only the sign of Delta counts, so one event moves a fixed amount. With 3 wheel
				// lines and SmallChange 20 that is 60 px, upward for positive Delta.
				ScrollPosition = new Point(ScrollPosition.X, ScrollPosition.Y - Math.Sign(e.Delta)*SystemInformation.MouseWheelScrollLines*_vScroll.SmallChange);
			}
			catch (Exception)
			{
			}
		} // OnMouseWheel

		/// <summary>
		/// Gets the least scroll position, that is necessary to see the rect given.
		/// </summary>
		/// <param name="docRect">The docRect to compare against the bounds.</param>
		/// <returns>The least scroll position to see the entire rect.</returns>
		public Point GetScrollPosToDisplayRect(Rectangle docRect)
		{
			Point pos = this.ScrollPosition;
			// Force the report cell to be visible
			if (IsRectVisible(docRect, true) == false) 
			{
				// Adjust the scrolling position
				Matrix dtove = Transformations.GetControlToDocumentMatrix(this.ScrollPosition,Zoom);
				Rectangle rView = Transformations.TransformRect(dtove, this.ScrollableArea);
				if (docRect.Bottom > rView.Bottom)
					pos = new Point(pos.X, Math.Max(0,Math.Min(docRect.Bottom - rView.Height, docRect.Top)));
				// Checked after the bottom case, so the top edge wins when both apply. The same
				// holds for left over right.
				if (docRect.Top < rView.Top)
					pos = new Point(pos.X, docRect.Top);
				if (docRect.Right > rView.Right)
					pos = new Point(Math.Max(0,Math.Min(docRect.Right - rView.Width, docRect.Left)), pos.Y);
				if (docRect.Left < rView.Left)
					pos = new Point(docRect.Left, pos.Y);
			}
			// The result is not clamped here. The ScrollPosition setter clamps it to the scroll
			// bar range.
			return pos;
		}

		/// <summary>
		/// Determines if the entire given rectangle is visible.
		/// </summary>
		/// <param name="docRect">The doc rect to compare against the bounds.</param>
		/// <param name="entirely">If true, docRect must be totally part of the scrollable area. If false then the scroll area need only to contain any part of the docRect.</param>
		/// <returns>True in case of docRect is visible.</returns>
		public virtual bool IsRectVisible(Rectangle docRect, bool entirely)
		{
			// Transform back
			Matrix dtove = Transformations.GetControlToDocumentMatrix(this.ScrollPosition,this.Zoom);
			Rectangle rView = Transformations.TransformRect(dtove, this.ScrollableArea);
			// Containment
			if (entirely) 
				return rView.Contains(docRect);
			return rView.IntersectsWith(docRect);
		}

		/// <summary>
		/// Scrolls the control to bring the area given to the middle. 
		/// </summary>
		/// <param name="r">The area to bring to the middle.</param>
		/// <returns>True in case of the rect now is visible.</returns>
		public bool ScrollToDisplayRect(Rectangle r)
		{
			this.ScrollPosition = GetScrollPosToDisplayRect(r);
			// Passing false returns true even when only part of the rect is visible.
			return IsRectVisible(r, false);
		}

		/// <summary>
		/// Scrolls the control vertically to bring the rect given to the middle. Does not change the horizontal scrolling.
		/// </summary>
		/// <param name="r">The area to bring to the middle.</param>
		/// <returns>True in case of the rect now is visible.</returns>
		public bool ScrollToDisplayRow(Rectangle r)
		{
			// Only the vertical component of the computed position is applied.
			this.ScrollPosition = new Point(this.ScrollPosition.X, GetScrollPosToDisplayRect(r).Y);
			return IsRectVisible(r, false);
		}

		/// <summary>
		/// Scrolls the control some pages to down and right.
		/// </summary>
		/// <param name="pagesDown">Page amount to down.</param>
		/// <param name="pagesRight">Page amount to right.</param>
		public virtual void ScrollByPage(int pagesDown, int pagesRight)
		{
			Point ipos = ScrollPosition;
			// One page is the visible extent. Negative counts scroll up or left, and the setter
			// clamps the result to the valid range.
			ipos.X += pagesRight * _hScroll.LargeChange;
			ipos.Y += pagesDown * _vScroll.LargeChange;
			ScrollPosition = ipos;
		}

		/// <summary>
		/// Scrolls the control some small scrolls to down and right.
		/// </summary>
		/// <param name="scrollsDown">Small scroll amount to down.</param>
		/// <param name="scrollsRight">Small scroll amount to right.</param>
		public virtual void ScrollBySmallScroll(int scrollsDown, int scrollsRight)
		{
			Point ipos = ScrollPosition;
			// Steps come from the bars' SmallChange, which RecalcScrollBars copies from
			// SmallScroll.
			ipos.X += scrollsRight * _hScroll.SmallChange;
			ipos.Y += scrollsDown * _vScroll.SmallChange;
			ScrollPosition = ipos;
		}
		#endregion

	}
}
