using System.Collections.Generic;
using System.Drawing;

using cc=ELDENIA.Arena3D.Design;

namespace ELDENIA.Arena.UI.Visualization
{
	/// <summary>
	/// Results of C3DSnapshotMaker.Multiaction; a step that was not asked for leaves its default.
	/// </summary>
	public class MultiactionResults
	{
		public Bitmap Thumbnail;
		public cc.Vector Size;
		public int FramesCount;
		public int PolygonCount;
		public cc.UnitType Units;
		public double scale;
		public List<string> Dependencies;
	}
}
