using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for MarkerIconAreaStacked.
	/// </summary>
	public class MarkerIconAreaStacked : MarkerIconBase
	{
		/// <summary>
		/// Declares no Paint override of its own, so this icon is drawn only by whatever
		/// MarkerIconBase.Paint does.
		/// </summary>
		public MarkerIconAreaStacked(LegendObject newLegendObject) : base(newLegendObject)
		{
		}
	}
}
