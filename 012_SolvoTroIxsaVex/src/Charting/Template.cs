using System.ComponentModel;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Support for template editing.
	/// </summary>
	[
	DescriptionAttribute("Save a template or Apply a template."),
	TypeConverter(typeof(TemplateTypeConverter)),
	BrowsableAttribute(true)
	]
	public class Template
	{
		/// <summary>
		/// Null until set; TemplateEditor passes this chart to TemplateDialog, which acts on it
		/// when OK is pressed.
		/// </summary>
		private Chart propChart = null;

		/// <remarks>
		/// Constructor.
		/// </remarks>
		public Template()
		{
		}

		/// <summary>
		/// The current Chart.
		/// </summary>
		public Chart Chart
		{
			get	{ return propChart; }
			set	{ propChart = value; }
		}
	}
}
