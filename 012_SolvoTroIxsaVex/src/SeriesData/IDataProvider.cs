namespace SolvoTro.IxsaVex.SeriesData
{
	/// <summary>
	/// Marks a class as a data provider that a Series can bind its components to.
	/// </summary>
	public interface IDataProvider
	{
	}
}
