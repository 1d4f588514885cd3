using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for MarkerIconAreaFloating.
	/// </summary>
	public class MarkerIconAreaFloating : MarkerIconBase
	{
		/// <summary>
		/// Uses the base filled box with no changes.
		/// </summary>
		public MarkerIconAreaFloating(LegendObject newLegendObject) : base (newLegendObject)
		{}
	}
}
