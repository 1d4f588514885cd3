/*
 * Saves a property grid's description-area height under the control's name plus a fixed suffix,
 * and sets it back from a Layout; invariant culture makes the number round-trip whatever the
 * user's locale.
 */
using System.Globalization;
using System.Windows.Forms;

namespace ELDENIA.ADK.UI.Layouts
{
	/// <summary>
	/// Keeps the height of a property grid's description area.
	/// </summary>
	public class PropertyGridLayout : ControlLayout
	{
		public PropertyGridLayout(PropertyGridEx grid) : base(grid)
		{
		}

		private string Key
		{
			get { return m_control.Name + ".DescriptionAreaHeight"; }
		}

		public override void StoreLayout(Layout layout)
		{
			layout.AddLayoutItem(new LayoutItem(Key, ((PropertyGridEx)m_control).DescriptionAreaHeight.ToString(CultureInfo.InvariantCulture)));
		}

		public override void RestoreLayout(Layout layout)
		{
			LayoutItem item = layout[Key];
			// With no item the grid stays as it is; a stored -1 hides the area again.
			if (item != null)
				((PropertyGridEx)m_control).DescriptionAreaHeight = int.Parse(item.Value, CultureInfo.InvariantCulture);
		}
	}
}
