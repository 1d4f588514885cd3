using System;
using System.ComponentModel;

namespace ELDENIA.Arena.UI.Visualization
{
	/// <summary>
	/// Shows the name of the camera a view panel looks through ("&lt;unassigned&gt;" when none); the
	/// camera itself is set by dropping a view from the toolbox, not typed.
	/// </summary>
	public class CameraPropertyConverter : StringConverter
	{
		public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
		{
			return false;
		}
	}
}
