using System.Drawing;
using System.ComponentModel;
using System.Windows.Forms;
using System.Windows.Forms.VisualStyles;

namespace ComCtrlsNet
{
	/// <summary>
	/// Internal toolbar base control. This class is for internal use.
	/// </summary>
	public class ToolbarBase : Control
	{
    private BandWrapper m_band;
    private VisualStyleRenderer m_renderer;
    
    /// <summary>
    /// Required designer variable.
    /// </summary>
		private System.ComponentModel.Container components = null;

		public ToolbarBase()
		{
      SetStyle(ControlStyles.Selectable, false);
      // Leaves background painting to the separate erase step, so OnPaintBackground below can draw
      // the parent.
      SetStyle(ControlStyles.AllPaintingInWmPaint, false);
      // A renderer exists only when visual styles are active. Without one, the normal background
      // is used.
      if (Application.RenderWithVisualStyles)
        m_renderer = new VisualStyleRenderer(VisualStyleElement.ExplorerBar.NormalGroupBackground.Normal);
      InitializeComponent();
		}

		/// <summary>
		/// Clean up any resources being used.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				if (components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Component Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.Name = "ToolbarBase";
			this.Size = new System.Drawing.Size(312, 24);
		}
		#endregion

    public override Size MinimumSize
    {
      get
      {
        // The minimum width always equals the current width, so layout never shrinks the toolbar
        // horizontally. Only the height comes from the stored value.
        return new Size(this.Width, base.MinimumSize.Height);
      }
      set
      {
        base.MinimumSize = value;
      }
    }

    public BandWrapper Band
    {
      get { return m_band; }
      set { m_band = value; }
    }

    protected bool DrawParentBackground(Graphics g, Rectangle rect)
    {
      if (m_renderer != null)
      {
        m_renderer.DrawParentBackground(g, rect, this);
        return true;
      }
      return false;
    }

    protected override void OnPaintBackground(PaintEventArgs pevent)
    {
      // Draws the themed parent background when it can, and otherwise falls back to the default
      // fill.
      if (!this.DrawParentBackground(pevent.Graphics, pevent.ClipRectangle))
        base.OnPaintBackground(pevent);
    }
	}
}
