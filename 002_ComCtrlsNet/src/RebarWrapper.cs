using System;
using System.Drawing;
using System.Windows.Forms;

namespace ComCtrlsNet
{
  /// <summary>
  /// A rebar: a strip docked at the top of its parent that lays its bands out one after another
  /// in band position order, wrapping to a new row when a band does not fit.
  /// </summary>
  public class RebarWrapper : Control
  {
    private BandCollection _bands;

    public RebarWrapper()
    {
      _bands = new BandCollection(this);
      this.Dock = DockStyle.Top;
      this.Height = 26;
    }

    public BandCollection Bands
    {
      get { return _bands; }
    }

    /// <summary>
    /// Places each visible band's child after the previous one; the rebar takes the height of
    /// its rows.
    /// </summary>
    protected override void OnLayout(LayoutEventArgs levent)
    {
      base.OnLayout(levent);
      _bands.SortByPosition();
      int x = 0, y = 0, rowHeight = 0;
      foreach (BandWrapper band in _bands)
      {
        Control child = band.Child;
        if (child == null || !band.Visible)
          continue;
        int width = band.HeaderWidth + child.Width;
        if (x > 0 && (x + width > this.ClientSize.Width || band.NewRow))
        {
          x = 0;
          y += rowHeight;
          rowHeight = 0;
        }
        child.Location = new Point(x + band.HeaderWidth, y);
        x += width;
        rowHeight = Math.Max(rowHeight, child.Height);
      }
      int height = Math.Max(y + rowHeight, 1);
      if (this.Height != height)
        this.Height = height;
    }
  }
}
