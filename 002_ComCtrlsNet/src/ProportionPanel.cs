/*
 * A panel docked to one side that, while KeepProportion is on, resizes the next sibling docked to
 * the same side on every parent resize. That sibling's width, or its height for top and bottom
 * docking, is kept at Proportion times the parent's size. The panel subscribes to the parent's
 * Resize event, moves the subscription when the parent changes and drops it on dispose.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace ComCtrlsNet
{
	public class ProportionPanel : Panel
	{
		private Control m_Parent;
		private bool m_keepProportion;
		private double m_proportion = 0.5;
		
		public ProportionPanel()
		{
			this.Dock = DockStyle.Left;
		}
		
		public bool KeepProportion
		{
			get {
				return this.m_keepProportion;
			}
			set {
				// The parent's Resize handler is hooked or unhooked only on a real change, so it
				// is not added twice.
				if (value != this.m_keepProportion) {
					this.m_keepProportion = value;
					this.ValidateKeepProportion(this.Parent);
				}
			}
		}
		
		public double Proportion
		{
			get {
				return this.m_proportion;
			}
			set {
				this.m_proportion = value;
			}
		}
		
		[System.ComponentModel.Browsable(false)]
		public Control ClipControl
		{
			get {
				Control returnControl = null;
				if (this.Parent != null) {
					// Walks the siblings after this panel in the parent's control order and
					// returns the first one with the same Dock, or null.
					for (int i = this.ControlIndex + 1; i < this.Parent.Controls.Count; i++) {
						Control nextControl = this.Parent.Controls[i];
						if (nextControl.Dock == this.Dock) {
							returnControl = nextControl;
							break;
						}
					}
				}
				return returnControl;
			}
		}
		
		[System.ComponentModel.Browsable(false)]
		public int ControlIndex
		{
			get {
				return this.Parent.Controls.GetChildIndex(this, false);
			}
		}
		
		private void PanelParent_ResizeHandler(object sender, EventArgs e)
		{
			if (this.m_keepProportion) {
				this.ApplyProportion(this.Parent, this.ClipControl);
			}
		}
		
		private void ApplyProportion(Control parent, Control clip)
		{
			if (parent != null && clip != null) {
				switch (this.Dock) {
					case DockStyle.Left:
					case DockStyle.Right:
						// For a parent 800 px wide and a proportion of 0.5, the clip control gets
						// a width of 400; the cast drops any fraction.
						clip.Size = new Size((int)(parent.Size.Width * this.m_proportion), clip.Size.Height);
						break;
					case DockStyle.Top:
					case DockStyle.Bottom:
						clip.Size = new Size(clip.Size.Width, (int)(parent.Size.Height * this.m_proportion));
						break;
				}
			}
		}
		
		private void ValidateKeepProportion(Control parent)
		{
			this.MonitorProportionControls(this.m_keepProportion, parent);
		}
		
		private void MonitorProportionControls(bool monitor, Control parent)
		{
			if (monitor) {
				if (parent != null) {
					parent.Resize += new EventHandler(this.PanelParent_ResizeHandler);
				}
			} else {
				if (parent != null) {
					parent.Resize -= new EventHandler(this.PanelParent_ResizeHandler);
				}
			}
		}
		
		protected override void Dispose(bool disposing)
		{
			this.MonitorProportionControls(false, this.Parent);
			base.Dispose(disposing);
		}
		
		protected override void OnParentChanged(EventArgs e)
		{
			base.OnParentChanged(e);
			// The old parent is unhooked before the new one is recorded; the new one is hooked
			// only if KeepProportion is on.
			if (this.m_Parent != this.Parent) {
				this.MonitorProportionControls(false, this.m_Parent);
				this.m_Parent = this.Parent;
				if (this.m_Parent != null) {
					this.ValidateKeepProportion(this.m_Parent);
				}
			}
		}
		
		public override DockStyle Dock
		{
			get {
				return base.Dock;
			}
			set {
				// Fill and None are ignored rather than rejected, so the panel keeps its previous
				// dock.
				if (value == DockStyle.Fill || value == DockStyle.None) {
					//do not throw exceptions while VS.NET is instantiating the control
				} else {
					base.Dock = value;
				}
			}
		}
		
	}
}
