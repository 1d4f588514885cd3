/*
 * Holds a rebar's bands as a typed list built on CollectionBase, links each added band back to
 * this collection and hands out sequential band IDs. Bands can be found by index, key, ID or
 * position. Removal calls DestroyBand on a band before dropping it from the list, and Clear goes
 * through that same path for every band. The nested enumerator walks the list by index, and the
 * lookups here iterate with it.
 */
using System;
using System.Collections;
using System.Windows.Forms;
using System.ComponentModel;
using System.ComponentModel.Design;
using System.Drawing.Design;

namespace ComCtrlsNet
{
  /// <summary>
  /// The editor attribute ties the collection to BandCollectionEditor for design-time editing in a
  /// property grid.
  /// </summary>
  [EditorAttribute(typeof(BandCollectionEditor), typeof(UITypeEditor))]
  public class BandCollection : CollectionBase, IEnumerable
  {
    /// <summary>
    /// Owning rebar, set once by the constructor and exposed read-only through Rebar.
    /// </summary>
    private RebarWrapper _rebar;
    /// <summary>
    /// Counter behind NextID; starts at 0 and is not reset by Clear or Remove.
    /// </summary>
    private int _idCounter;

    public BandWrapper this[int Index]
    {
      get
      {
        return (BandWrapper)List[Index];
      }
    }
    /// <summary>
    /// Linear search using string equality; the first match wins if keys repeat, and a null key
    /// returns null rather than matching bands whose Key is null.
    /// </summary>
    public BandWrapper this[string Key]
    {
      get
      {
        if (Key == null)
          return null;
        foreach (BandWrapper band in this)
        {
          if (band.Key == Key)
            return band;
        }
        return null;
      }
    }
    public BandCollection(RebarWrapper rebar)
    {
      _rebar = rebar;
    }
    public BandWrapper Add(BandWrapper band)
    {
      List.Add(band);
      // Back-reference so the band can reach its owning collection.
      band.Bands = this;
      return band;
    }
    public void AddRange(BandWrapper[] bands)
    {
      foreach (BandWrapper band in bands)
        this.Add(band);
    }

    /// <summary>
    /// Returns the first band with this ID, or null when none has it.
    /// </summary>
    public BandWrapper BandFromID(int ID)
    {
      foreach (BandWrapper band in this)
      {
        if (band.ID == ID)
          return band;
      }
      return null;
    }
    /// <summary>
    /// Returns the first band at this position, or null when none is there.
    /// </summary>
    public BandWrapper BandFromPosition(int Position)
    {
      foreach (BandWrapper band in this)
      {
        if (band.Position == Position)
          return band;
      }
      return null;
    }
    public void SortByPosition()
    {
      // Sorting InnerList uses each element's IComparable, so BandWrapper's comparison decides the
      // order; it bypasses CollectionBase's change hooks.
      InnerList.Sort();
    }
    /// <summary>
    /// Removes bands one at a time from index 0 so each goes through Remove and DestroyBand;
    /// base.Clear then runs on the already-empty list.
    /// </summary>
    public void Clear()
    {
      while (this.List.Count > 0)
        Remove(0);
      base.Clear();
    }
    public void Remove(int Index)
    {
      Remove(this[Index]);
    }
    public void Remove(string Key)
    {
      Remove(this[Key]);
    }
    public void Remove(BandWrapper band)
    {
      // DestroyBand runs while the band is still in the list.
      band.DestroyBand();
      List.Remove(band);
    }
    /// <summary>
    /// Reads the collection by index on every Current, so changes made during enumeration are seen;
    /// Index starts at -1 so the first MoveNext lands on 0.
    /// </summary>
    public class BandEnumerator : IEnumerator
    {
      int Index;
      BandCollection Collection;
      public BandEnumerator(BandCollection Bands)
      {
        Collection = Bands;
        Index = -1;
      }
      public bool MoveNext()
      {
        Index++;
        return Index < Collection.Count;
      }
      public void Reset()
      {
        Index = -1;
      }
      public BandWrapper Current
      {
        get
        {
          return (BandWrapper)Collection[Index];
        }
      }
      object IEnumerator.Current
      {
        get
        {
          return Current;
        }
      }
    }
    /// <summary>
    /// Returning the typed enumerator lets foreach yield BandWrapper directly; the explicit
    /// interface version below forwards to it.
    /// </summary>
    public BandEnumerator GetEnumerator()
    {
      return new BandEnumerator(this);
    }

    IEnumerator IEnumerable.GetEnumerator()
    {
      return GetEnumerator();
    }
    public int IndexOf(BandWrapper band)
    {
      return List.IndexOf(band);
    }
    /// <summary>
    /// Returns the current value, then increments it: the first call gives 0, then 1, 2 and so on.
    /// </summary>
    internal int NextID()
    {
      return _idCounter++;
    }

    public RebarWrapper Rebar
    {
      get
      {
        return _rebar;
      }
    }

    /// <summary>
    /// InnerList.ToArray throws InvalidCastException if an element cannot be stored in an array of
    /// the given type.
    /// </summary>
    public Array ToArray(Type type)
    {
      return this.InnerList.ToArray(type);
    }
    public BandWrapper[] ToArray()
    {
      return (BandWrapper[])this.InnerList.ToArray(typeof(BandWrapper));
    }
  }
}
