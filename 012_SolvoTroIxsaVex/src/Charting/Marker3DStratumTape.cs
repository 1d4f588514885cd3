using System.Drawing.Drawing2D;
using System.Web.UI;
using Bravolix.Utilities;
using SolvoTro.IxsaVex.Engine3D;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The 3D Surface Chart Stream
	/// 
	/// A stream will be drawn on the chart according to the tangent of the of the gird on
	/// the y-axis.
	/// </summary>
	public class Marker3DStratumTape	: Marker3DStratum {

		public Marker3DStratumTape(SeriesDrawing seriesDrawing, int dataPoint)
			: base (seriesDrawing, dataPoint) {
		}

		protected override bool IsSurfaceShaded( Surface surface, Side side ) {
			// Only the exterior of the Top face is unshaded; every other face and side is shaded.
			bool carry = (Surface.Top == surface && Side.Exterior == side ? false : true);
			return carry;
		}
	}
}
