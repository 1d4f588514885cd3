using System;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
	/// <summary>
	/// One thumbnail of the navigator: its caption, the ID of what it shows (a file path, a library
	/// resource ID, a style state ID or "library|resource"), the origin code of that ID ("E", "R", "S",
	/// "L") and a tooltip. It travels in drag and drop as XML (format "Coliseum:ThumbInfo:1.0").
	/// </summary>
	[Serializable]
	public class ThumbInfo
	{
		public string Name;
		public string FileId;
		public string Origin;
		public string ToolTip;

		public ThumbInfo()
		{
		}

		public ThumbInfo(string name, string fileId, string origin, string toolTip)
		{
			Name = name;
			FileId = fileId;
			Origin = origin;
			ToolTip = toolTip;
		}
	}
}
