using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace ComCtrlsNet
{
  /// <summary>
  /// One band of a RebarWrapper: it holds a child control (e.g. a ToolbarBase) and its place
  /// among the bands.
  /// </summary>
  public class BandWrapper : Component, IComparable
  {
    private BandCollection _bands;
    private Control _child;
    private string _key;
    private string _text;
    private int _id = -1;
    private int _position;
    private bool _visible = true;
    private bool _newRow;
    private int _headerWidth = 8;

    public BandWrapper()
    {
    }

    public BandWrapper(string key, Control child)
    {
      _key = key;
      Child = child;
    }

    /// <summary>
    /// The collection the band belongs to; joining one gives the band its ID, its position at
    /// the end and puts its child on the rebar.
    /// </summary>
    [Browsable(false)]
    public BandCollection Bands
    {
      get { return _bands; }
      set
      {
        _bands = value;
        if (_bands != null)
        {
          _id = _bands.NextID();
          _position = _bands.IndexOf(this);
          CreateBand();
        }
      }
    }

    public Control Child
    {
      get { return _child; }
      set
      {
        if (_child != null && _child.Parent != null)
          _child.Parent.Controls.Remove(_child);
        _child = value;
        if (_child is ToolbarBase)
          ((ToolbarBase)_child).Band = this;
        CreateBand();
      }
    }

    public string Key
    {
      get { return _key; }
      set { _key = value; }
    }

    public string Text
    {
      get { return _text; }
      set { _text = value; }
    }

    public int ID
    {
      get { return _id; }
    }

    /// <summary>
    /// The band's place on the rebar; bands are laid out by ascending position.
    /// </summary>
    public int Position
    {
      get { return _position; }
      set
      {
        _position = value;
        if (Rebar != null) Rebar.PerformLayout();
      }
    }

    public bool Visible
    {
      get { return _visible; }
      set
      {
        _visible = value;
        if (_child != null) _child.Visible = value;
        if (Rebar != null) Rebar.PerformLayout();
      }
    }

    /// <summary>
    /// True to start a new row of bands with this band.
    /// </summary>
    public bool NewRow
    {
      get { return _newRow; }
      set
      {
        _newRow = value;
        if (Rebar != null) Rebar.PerformLayout();
      }
    }

    public int HeaderWidth
    {
      get { return _headerWidth; }
      set { _headerWidth = value; }
    }

    [Browsable(false)]
    public RebarWrapper Rebar
    {
      get { return _bands == null ? null : _bands.Rebar; }
    }

    private void CreateBand()
    {
      if (Rebar != null && _child != null && _child.Parent != Rebar)
      {
        Rebar.Controls.Add(_child);
        Rebar.PerformLayout();
      }
    }

    /// <summary>
    /// Takes the band's child off the rebar.
    /// </summary>
    public void DestroyBand()
    {
      RebarWrapper rebar = Rebar;
      if (rebar != null && _child != null && _child.Parent == rebar)
        rebar.Controls.Remove(_child);
      _bands = null;
      if (rebar != null) rebar.PerformLayout();
    }

    public int CompareTo(object obj)
    {
      BandWrapper other = obj as BandWrapper;
      if (other == null) return 1;
      return _position.CompareTo(other._position);
    }
  }
}
