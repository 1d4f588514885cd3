using System;
using System.Windows.Forms;
using System.Drawing;

using ELDENIA.ADK.UI.Services;

namespace ELDENIA.ADK.UI.CrossReferenceServices
{
  /// <summary>
  /// Derived class of TreeNode enabling to store a Referent object in a tree node and
  /// to customize its specific behavior.
  /// </summary>
  public class XRefTreeNode : TreeNode, IComparable
  {
    /// <summary>
    /// Declares an instance of the tree node's contained Referent object.
    /// </summary>
    private XReferentBase _xRefDataObject = null;

    /// <summary>
    /// Declares the bit flag which indicates wether node is direct or indirect referent.
    /// </summary>
		private bool _isDirectReferent = false;

    /// <summary>
    /// Initializes an instance of this class and set its icon and text based on 
    /// the specified Referent object.
    /// </summary>
    /// <param name="target">Referent object to use.</param>
    public XRefTreeNode(XReferentBase target)
    {
      // The target is dereferenced at once, so a null referent throws here; the parameterless
      // constructor is the only way to build a node without one.
      _xRefDataObject = target;

      Text = _xRefDataObject.Text;

      // Both indexes take the same picture so the icon does not change when the node is selected.
      ImageIndex = SelectedImageIndex =
        GraphicsServiceProvider.Instance.GetPictureIndex(_xRefDataObject.IconKey);
    }

    /// <summary>
    /// Initializes a new instance of this class.
    /// </summary>
    public XRefTreeNode() { }

    /// <summary>
    /// XReferent object contained by this node.
    /// </summary>
    public XReferentBase XRefDataObject
    {
      get { return _xRefDataObject; }
      set
      {
        // Reassigning the same referent is a no-op, so the text and font are not reset needlessly.
        if (_xRefDataObject != value)
        {
          _xRefDataObject = value;
          // Reads through the property after the field is set, so the text always comes from the
          // new referent.
          Text = XRefDataObject.Text;

          // Set the direct referent right to direct if node contains a VirtualReferent
          IsDirectReferent = (_xRefDataObject is XReferentVirtual);
        }
      }
    }

    #region IsDirectReferent

    /// <summary>
    /// Property of direct referent flag. When true, the tree node represents a direct 
    /// referent ,i.e. the common containment link between an explicit or implicit referent.
    /// </summary>
    public bool IsDirectReferent
    {
      get { return _isDirectReferent; }
      set
      {
        // The icon and font are rebuilt only on a real change, so a new Font object is not created
        // for every redundant assignment.
        if (_isDirectReferent != value)
        {
          _isDirectReferent = value;

          // The icon is looked up again from the referent, so setting this flag before a referent
          // is assigned throws on the null field.
          ImageIndex = SelectedImageIndex =
           GraphicsServiceProvider.Instance.GetPictureIndex(_xRefDataObject.IconKey);

          if (_isDirectReferent)
          {
            // Direct links are shown in bold 8-point sans serif; indirect ones use the same face
            // in regular weight, so both keep the same row height.
            NodeFont = new Font(new Font(FontFamily.GenericSansSerif, 8.0f), FontStyle.Bold);
          }
          else
          {
            NodeFont = new Font(new Font(FontFamily.GenericSansSerif, 8.0f), FontStyle.Regular);
          }
        }
      }
    }
    #endregion IsDirectReferent

    /// <summary>
    /// Returns a string of values presenting the tree node.
    /// </summary>
    /// <returns>Multi-line description of the node and its referent.</returns>
    public override string ToString()
    {
      string str = this.GetType().FullName;
      str += "\r\nCount of children:" + Nodes.Count;

      // Without a referent only the type name, child count and a null note are listed.
      if (XRefDataObject != null)
      {
        str += "\r\n---ReferentClass data";
        str += "\r\nReferentClass: " + XRefDataObject.GetType().FullName;
        str += "\r\nText: " + XRefDataObject.Text;
        str += "\r\nStartExpanded: " + XRefDataObject.StartExpanded;
        str += "\r\nID: " + XRefDataObject.ID.ToString();
        str += "\r\nTag: " + XRefDataObject.Tag;
        str += "\r\nDisplayName: " + XRefDataObject.DisplayName;
        str += "\r\nTreeParentReferentObject: " +
          ((XRefDataObject.TreeParentXReferentObject != null) ?
            XRefDataObject.TreeParentXReferentObject.GetType().FullName :
            "null");

        if (XRefDataObject.SCDataObject != null)
        {
          str += "\r\n---BusinessClass data";
          str += "\r\nBusinessClass: " + XRefDataObject.SCDataObject.GetType().FullName;
          str += "\r\nName: " + XRefDataObject.SCDataObject.Name;
        }

        // If the containged Referent is virtual ReferentClass then 
        // add the ReferentClass owner
        XReferentVirtual virtualReferent = XRefDataObject as XReferentVirtual;
        // A virtual referent also lists its owner's data, so its owner must not be null here.
        if (virtualReferent != null)
        {
          XReferentBase _XRefReferentClass = virtualReferent.OwnerXReferentObject;

          // Add Owner data
          str += "\r\n---------- Virtual ReferentClass owner data --------------";
          str += "\r\nReferentClass: " + _XRefReferentClass.GetType().FullName;
          str += "\r\nText: " + _XRefReferentClass.Text;
          str += "\r\nStartExpanded: " + _XRefReferentClass.StartExpanded;
          str += "\r\nID: " + _XRefReferentClass.ID.ToString();
          str += "\r\nTag: " + _XRefReferentClass.Tag;
          str += "\r\nDisplayName: " + _XRefReferentClass.DisplayName;
          str += "\r\nTreeParentReferentObject: " +
            ((_XRefReferentClass.TreeParentXReferentObject != null) ?
              _XRefReferentClass.TreeParentXReferentObject.GetType().FullName :
              "null");

          if (_XRefReferentClass.SCDataObject != null)
          {
            str += "\r\n---BusinessClass data";
            str += "\r\nBusinessClass: " + _XRefReferentClass.SCDataObject.GetType().FullName;
            str += "\r\nName: " + _XRefReferentClass.SCDataObject.Name;
          }
        }
      }
      else
      {
        str += "\r\nReference to referent is null";
      }
      return str;
    }
    /// <summary>
    /// Implements IComparable.CompareTo by comparing the text of two tree nodes. 
    /// </summary>
    /// <param name="obj">Reference to a tree node.</param>
    /// <returns>A signed number indicating the position of the upstream node.</returns>
    public int CompareTo(object obj)
    {
      // Null sorts before every node, and any object that is not an XRefTreeNode sorts after this
      // one.
      if (obj == null)
      {
        return 1;
      }
      else if (this == obj)
      {
        return 0;
      }
      else if (obj is XRefTreeNode)
      {
        // Ordering uses the culture-sensitive string comparison of the visible text; nodes with
        // equal text compare as 0 even when they hold different referents.
        return Text.CompareTo(((XRefTreeNode)obj).Text);
      }
      else
      {
        return -1;
      }
    }
  }
}
