using System;

namespace SolvoTro.IxsaVex.SeriesData
{
	#region Random Data Provider

	/// <summary>
	/// Performs database connectivity work, but instead of attempting to hit database, generates
	/// random data--useful for demonstrations and debugging. Provides random numbers,
	/// using this data provider.
	/// </summary>
	public class RandomDataProvider : IDataProvider, IConnection, IDataRetrieve
	{
		/// <summary>
		/// A connection string describing where data can be found.
		/// </summary>
		private string connectionString = null;

		/// <summary>
		/// All information needed, except for the connection string, to compile list of data.
		/// </summary>
		private string selectString = null;

		/// <summary>
		/// Provides random number generation.
		/// </summary>
		private Random random = null;


		#region Random Data Provider Class - Property Definitions

		/// <summary>
		/// A member string of the object use to obtain series data
		/// from a source. The string is in the form of: Provider=MSDAORA; Data Source=ORACLE8i9; Persist Security Info=True
		/// </summary>
		/// <value>Description not available</value>
		public string ConnectionString
		{
			get
			{
				return connectionString;
			}
			set
			{
				connectionString = value;
			}
		}

		/// <summary>
		/// A member string of the object use to obtain series data
		/// from a source. The string represents the SQL string used to
		/// pull data from a source. The string is in the form of: SELECT ACTUAL_SETTLED, TRADING_DATE FROM ACTUAL_SETTLEMENTS_V00]
		/// </summary>
		/// <value>Description not available</value>
		public string SelectString
		{
			get
			{
				return selectString;
			}
			set
			{
				selectString = value;
			}
		}


		#endregion Random Data Provider Class - Property Definitions


		#region --- Constructors ---

		/// <summary>
		/// Default constructor, creates the random number generator and pauses briefly
		/// so that instances created in a row get different seeds.
		/// </summary>
		public RandomDataProvider()
		{
			random = new Random();
			// Random() is seeded from the system clock, so the pause makes it likely that
			// instances created back to back get different seeds and sequences.
			System.Threading.Thread.Sleep(10);  // 10 milliseconds
		}

		#endregion


		#region --- Public Core Interface Methods

		/// <summary>
		/// Provide the necessary logic to instantiate a database connection.
		/// </summary>
		public void OpenConnection()

		{
			// do nothing
		}


		/// <summary>
		/// Provide the necessary logic to terminate a database connection.
		/// </summary>
		public void CloseConnection()
		{
			// do nothing
		}


		/// <summary>
		/// Provide the necessary logic to drop and open a new database connection.
		/// </summary>
		public void RefreshConnection()
		{
			// do nothing
		}


		/// <summary>
		/// Indicates if database connection currently open
		/// </summary>
		/// <returns>bool</returns>
		public bool IsConnected()
		{
			return true;
		}


		/// <summary>
		/// Does a field source exist in the data set?
		/// </summary>
		/// <param name="fieldSource">
		/// The fieldSource we want to know about - a column name or column index (string or int).
		/// </param>
		public bool DoesFieldSourceExist(object fieldSource)
		{
			return true;
		}

		#endregion


		#region --- Public Data Access Interface Methods

		/// <summary>
		/// Indicates how many data points are available in the data set. The fieldSource argument is
		/// not significant.
		/// </summary>
		/// <param name="fieldSource">
		/// The fieldSource we want to count - a column name or column index (string or int).
		/// </param>
		public int DataPointCount(object fieldSource)
		{
			// No points are reported, so callers that loop on the count read no values.
			return 0;
		}


		/// <summary>
		/// Return a boolean value to indicate the data type of the object referenced.
		/// As long as the field source is available, letting us retrieve primative types
		/// from the data set, we can safely say that we can deliver a number type.
		/// </summary>
		public bool IsNumberType(object fieldSource)
		{
			return true;
		}


		/// <summary>
		/// Find the minimum and maximum values contained within the given fieldSource and data point range.
		/// </summary>
		/// <param name="fieldSource">fieldSource is a key that tells us what column to fetch values from.</param>
		public void FindMinMaxValues(object fieldSource, int startDataPoint, int endDataPoint, out double minValue, out double maxValue)
		{
			// the random values always lie within this range
			minValue = 0;
			// These fixed bounds match GetValue, whose Next(100) gives integers from 0 to 99.
			maxValue = 100;
		}
		

		/// <summary>
		/// Fetch the value from the given field at the specified data point.
		/// </summary>
		/// <param name="fieldSource">
		/// The fieldSource is the key that tells us where to attempt to retrieve values from.
		/// </param>
		public double GetValue(object fieldSource, int dataPoint)
		{
			double val = 0;
			// Every call draws a new value, so reading the same data point twice gives different
			// results.
			val = random.Next(100);
			return val;
		}


		/// <summary>
		/// Fetch the value from the given field at the specified data point.
		/// </summary>
		/// <param name="fieldSource">
		/// The fieldSource is the key that tells us where to attempt to retrieve values from.
		/// </param>
		public string GetLabel(object fieldSource, int dataPoint)
		{
			string label = null;
			// Labels are always null for random data.
			return label;
		}

		#endregion
	}
	#endregion
}
