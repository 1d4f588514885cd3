using System;
using System.Collections;


namespace SolvoTro.IxsaVex.SeriesData
{
	#region Memory Data Provider Class

	/// <summary>
	/// Maps data points in a hashtable to retrieve values.
	/// </summary>
	public class MemoryDataProvider : IDataProvider, IConnection, IDataRetrieve, IDataInsert
	{
		#region --- Variable Declarations ---

		/// <summary>
		/// A connection string describing where data can be found.
		/// </summary>
		private string connectionString = null;

		/// <summary>
		/// All information needed, except for the connection string, to compile list of data.
		/// </summary>
		private string selectString = null;

		/// <summary>
		/// A map of data points stored as key-value pairs.
		/// </summary>
		private System.Collections.Hashtable dataPointMap = new Hashtable();

		#endregion


		#region Memory Data Provider Class - Property Definitions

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

		
		#endregion Memory Data Provider Class - Property Definitions


		#region --- Constructors ---

		/// <summary>
		/// Default constructor, does nothing at present.
		/// </summary>
		public MemoryDataProvider()
		{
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
		    // The count is the number of keys stored. Indices that were never set count for
		    // nothing, so gaps in the keys shrink the range that gets scanned.
		    return dataPointMap.Count;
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
			// set return values to meaningless defaults
			minValue = 0;
			maxValue = 0;

			// evalute the start and end data points and adjust as necessary
			int startPoint = 0;
			int endPoint = 0;
			// A negative bound means keys 0 through Count-1. Keys are boxed ints, so data point i
			// is the entry stored under the int key i.
			if (0 > startDataPoint || 0 > endDataPoint)
			{
				startPoint = 0;
				endPoint = dataPointMap.Count-1;
			}
			else
			{
				startPoint = startDataPoint;
				endPoint = Math.Min(endDataPoint, dataPointMap.Count-1);
			}

			// determine the min and max values
			try
			{
				// The starting key seeds both min and max. A missing key gives null, which
				// converts to 0 and can pull the min down to 0.
				minValue = Convert.ToDouble(dataPointMap[startPoint]);
				maxValue = Convert.ToDouble(dataPointMap[startPoint]);

				for (int i = startPoint; i<=endPoint; i++)
				{
					// A value that cannot be converted stops the scan; the extremes found so far
					// are kept.
					double value = Convert.ToDouble(dataPointMap[i]);

					if (maxValue < value)
					{
						maxValue = value;
					}
					if (minValue > value)
					{
						minValue = value;
					}

				}
			}
			catch (Exception)
			{
				// do nothing
			}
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
			try
			{
                val = Convert.ToDouble(dataPointMap[dataPoint]);
			}
			catch (Exception)
			{
				// do nothing
			}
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
			try
			{
				// A missing key makes ToString throw on null, which is caught, so the label comes
				// back null.
				label = dataPointMap[dataPoint].ToString();
			}
			catch (Exception)
			{
				// do nothing
			}
			return label;
		}


		/// <summary>
		/// Set/replace the value stored in a given dataPoint location.
		/// </summary>
		public void SetValue(object fieldSource, int dataPoint, object newValue)
		{
			try
			{
                // Setting a key replaces any value already stored there; the fieldSource argument
                // is ignored, so this provider holds a single series.
                dataPointMap[dataPoint] = newValue;
			}
			catch (Exception)
			{
				// do nothing
			}
		}

		#endregion
	}
	#endregion
}
