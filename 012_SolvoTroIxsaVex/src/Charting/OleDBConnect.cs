using System;
using System.ComponentModel;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// The chart's OleDB connection: one OleDBDataProvider that series bind to. The provider is
	/// (re)opened once both the connect and the select strings are set.
	/// </summary>
	[CLSCompliant(true)]
	public class OleDBConnect : PropertyObject
	{
		internal OleDBDataProvider propOleDBDataProvider = new OleDBDataProvider();

		public string ConnectString
		{
			get{return propOleDBDataProvider.ConnectionString;}
			set{propOleDBDataProvider.ConnectionString = value; Reconnect();}
		}

		public string SelectString
		{
			get{return propOleDBDataProvider.SelectString;}
			set{propOleDBDataProvider.SelectString = value; Reconnect();}
		}

		[Browsable(false)]
		public OleDBDataProvider OleDBDataProvider
		{
			get{return propOleDBDataProvider;}
		}

		/// <summary>
		/// A connection that fails leaves the provider closed; BindComponent then refuses it.
		/// </summary>
		private void Reconnect()
		{
			if (propOleDBDataProvider.IsConnected())
			{
				propOleDBDataProvider.CloseConnection();
			}
			if (String.IsNullOrEmpty(ConnectString) || String.IsNullOrEmpty(SelectString))
			{
				return;
			}
			try
			{
				propOleDBDataProvider.OpenConnection();
			}
			catch (Exception e)
			{
				System.Diagnostics.Debug.WriteLine("OleDB connection failed: " + e.Message);
			}
			FireChangedEvent();
		}

		public override string ToString()
		{
			return "OleDB connection";
		}
	}
}
