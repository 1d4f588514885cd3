/*
 * A read-only check box cell whose formatting always passes true to the base class instead of the
 * stored value. It therefore paints checked even if Value is later set to false or null.
 */
using System.ComponentModel;
using System.Windows.Forms;

namespace TorvaZa.SolviTo.FTAManager.View
{
    /// <summary>
    /// A check box cell that always shows checked and can't be changed.
    /// </summary>
    public class DataGridViewAlwaysCheckedCell : DataGridViewCheckBoxCell
    {
        public DataGridViewAlwaysCheckedCell()
        {
            // Value also starts as true, so code that reads the cell sees it checked too.
            this.ReadOnly = true;
            this.Value = true;
        }

        protected override object GetFormattedValue(object value, int rowIndex, ref DataGridViewCellStyle cellStyle,
            TypeConverter valueTypeConverter, TypeConverter formattedValueTypeConverter, DataGridViewDataErrorContexts context)
        {
            return base.GetFormattedValue(true, rowIndex, ref cellStyle, valueTypeConverter, formattedValueTypeConverter, context);
        }
    }
}
