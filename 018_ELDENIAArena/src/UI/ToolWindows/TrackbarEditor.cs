using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace ELDENIA.Arena.UI.ToolWindows
{
    /// <summary>
    /// Drops a trackbar under an integer property of the property grid. While the thumb moves, the
    /// wrapper (when it is an ITrackbarEditorFeedback) gets Changing with each value; when the
    /// drop-down closes on a new value, it gets Changed with the new and the original value.
    /// </summary>
    public class TrackbarEditor : UITypeEditor
    {
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.DropDown;
        }

        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            IWindowsFormsEditorService edSvc = provider == null ? null :
                (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
            if (edSvc == null || context == null)
                return value;

            int originalValue = Convert.ToInt32(value);
            TrackBar trackBar = CreateTrackBar(context, originalValue);
            ITrackbarEditorFeedback feedback = context.Instance as ITrackbarEditorFeedback;
            trackBar.ValueChanged += delegate
            {
                if (feedback != null)
                    feedback.TrackbarEditorValueChanged(context, trackBar.Value, originalValue, TrackbarEditorFeedbackValueChangeType.Changing);
            };
            edSvc.DropDownControl(trackBar);

            int newValue = trackBar.Value;
            if (feedback != null && newValue != originalValue)
                feedback.TrackbarEditorValueChanged(context, newValue, originalValue, TrackbarEditorFeedbackValueChangeType.Changed);
            return newValue;
        }

        /// <summary>
        /// A trackbar over the property's range (0 to 100 when the property names none), at value.
        /// </summary>
        private static TrackBar CreateTrackBar(ITypeDescriptorContext context, int value)
        {
            int min = 0, max = 100;
            TrackbarEditorPropertiesAttribute range = context.PropertyDescriptor == null ? null :
                context.PropertyDescriptor.Attributes[typeof(TrackbarEditorPropertiesAttribute)] as TrackbarEditorPropertiesAttribute;
            if (range != null)
            {
                min = range.Minimum;
                max = range.Maximum;
            }
            TrackBar trackBar = new TrackBar();
            trackBar.Minimum = min;
            trackBar.Maximum = max;
            trackBar.TickFrequency = Math.Max(1, (max - min) / 10);
            trackBar.Value = Math.Max(min, Math.Min(max, value));
            return trackBar;
        }
    }
}
