using System;
using System.ComponentModel.Design;

namespace ComCtrlsNet
{
  /// <summary>
  /// Design-time editor of a BandCollection: edits its BandWrapper items.
  /// </summary>
  public class BandCollectionEditor : CollectionEditor
  {
    public BandCollectionEditor(Type type) : base(type)
    {
    }

    protected override Type CreateCollectionItemType()
    {
      return typeof(BandWrapper);
    }
  }
}
