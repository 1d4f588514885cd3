/*
 * Designer for the chart control: once it is attached to a component, it switches that control
 * into design-time mode.
 */
using System.ComponentModel;
using System.Windows.Forms.Design;
using System.Windows.Forms;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// Summary description for WinChartDesigner.
	/// </summary>
	public class WinChartDesigner : ControlDesigner
	{
		public WinChartDesigner()
		{
		}
		#region overrides

		public override void Initialize(IComponent component)
		{
			base.Initialize (component);
			GalriRexChart ctrl = (GalriRexChart) component;
			// This also turns on the chart's AutoInvalidate, unless the failed license check left
			// the chart null.
			ctrl.InDesignTime = true;

			
		}

		#endregion
	}
	
}
