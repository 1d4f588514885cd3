using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Drawing.Design;
using System.Drawing.Drawing2D;

namespace SolvoTro.IxsaVex.Charting {
  /// <summary>
  /// This class is used as a modal editor for properties
  /// of the IXSAVEX Chart class
  /// </summary>
  public class PropDialogEditor : UITypeEditor {

    public PropDialogEditor() : base() { }

    /// <summary>
    /// The Modal style shows the ellipsis button only when the grid has a concrete instance behind
    /// the property; otherwise the base style is kept.
    /// </summary>
    public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context) {
      if ((context!=null) && (context.Instance!=null)) {
        return UITypeEditorEditStyle.Modal;
      } else {
        return base.GetEditStyle(context);
      }
    }

    /// <summary>
    /// The EditValue method of the UITypeEditor class
    /// </summary>
    /// <param name="context">A context object for the property</param>
    /// <param name="provider">A provider for design services</param>
    /// <param name="value">The current value of the property</param>
    /// <returns>A modified value of the property</returns>
    public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, Object value) {
      IWindowsFormsEditorService edSvc = null;
        if  ((context!=null) && (context.Instance!=null) && (provider!=null)) {
            edSvc = (IWindowsFormsEditorService) provider.GetService(typeof(IWindowsFormsEditorService));
            if (edSvc != null) {
                // The value is assumed to be a Chart; any other type throws here.
                Chart chartObj = (Chart)value;
                // The changing/changed pair brackets the sheet so the designer records the edits
                // for undo and marks the form dirty.
                context.OnComponentChanging();
                chartObj.DisplayChartPropertySheet(true);
                context.OnComponentChanged();
            }
        }
      // The same instance is returned, since the sheet edits the chart in place rather than
      // producing a new value.
      return value;
    }



  }
}
