using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for MarkerIconAreaPercent.
	/// </summary>
	public class MarkerIconAreaPercent : MarkerIconBase
	{
		/// <summary>
		/// Uses the base filled box.
		/// </summary>
		public MarkerIconAreaPercent(LegendObject newLegendObject) : base (newLegendObject)
		{}
	}
}
