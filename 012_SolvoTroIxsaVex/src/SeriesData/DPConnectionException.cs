using System;

namespace SolvoTro.IxsaVex.SeriesData
{
	/// <summary>
	/// An exception thrown when the data provider connection fails.
	/// </summary>
	[CLSCompliant(true)]
	public class DPConnectionException : Exception
	{
		/// <summary>
		/// Create a new instance of DPConnectionException.
		/// </summary>
		/// <param name="message"></param>
		public DPConnectionException( string message )
			: base( message )
		{
		}
	}

}
