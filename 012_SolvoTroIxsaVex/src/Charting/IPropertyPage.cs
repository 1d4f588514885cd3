/*
 * Contract for a property page that refreshes its contents through UpdatePage.
 */
namespace SolvoTro.IxsaVex.Charting
{
	public interface IPropertyPage
	{
        void UpdatePage();
	}
}
