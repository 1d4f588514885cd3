using System;
using System.Data;
using System.Data.OleDb;

namespace SolvoTro.IxsaVex.SeriesData
{
	#region OleDB Data Provider Class

	/// <summary>
	/// Maps data points in a table generated from an OleDb connection to retrieve values.
	/// </summary>
	[CLSCompliant(true)]
	public class OleDBDataProvider : IDataProvider, IConnection, IDataRetrieve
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
		/// The dataset that the data comes from. Populated with entries directly from OleDb.
		/// </summary>
		private DataSet dataset = null;

		/// <summary>
		/// We can't reconnect if data exists in our dataset.
		/// </summary>
		private bool connectionIsOpen = false;

		/// <summary>
		/// A table within the dataset. Provides better speed by providing a direct reference.
		/// </summary>
		private DataTable table = null;

		/// <summary>
		/// A rows collection, in the context of the above table. Provides better speed by providing a direct reference.
		/// </summary>
		private DataRowCollection rows = null;

		#endregion


		#region OleDB Data Provider Class - Property Definitions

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

		#endregion OleDB Data Provider Class - Property Definitions


		#region --- Constructors ---

		/// <summary>
		/// Default constructor, does nothing at present.
		/// </summary>
		public OleDBDataProvider()
		{
		}

		#endregion


		#region --- Public Core Interface Methods

		/// <summary>
		/// Provide the necessary logic to instantiate a database connection.
		/// </summary>
		public void OpenConnection()
		{
			// guess some suppostions that failed
			if (connectionIsOpen)
			{
				DPConnectionException cx = new DPConnectionException("Connection is already open.  Use the RefreshConnection method instead.");
				throw cx;
			}

      // do not attempt connection unless all dependencies are satisfactory
			if (connectionString == null)
			{
				DPConnectionException cx = new DPConnectionException("The ConnectionString property has not been set.");
				throw cx;
			}
			if (selectString == null)
			{
				DPConnectionException cx = new DPConnectionException("The SelectString property has not been set.");
				throw cx;
			}
			OleDbConnection oleConn = null;
			try // to create a connection and populate table when successfull
			{
				// connect to a db
				oleConn = new OleDbConnection();
				oleConn.ConnectionString = connectionString;
				// The connection is open only while Fill runs. After that all reads come from the
				// in-memory data set, and connectionIsOpen means the data was loaded.
				oleConn.Open();

				// get data using adapter
				dataset = new System.Data.DataSet();
				OleDbDataAdapter oleDap = new OleDbDataAdapter();
				oleDap.SelectCommand = new OleDbCommand(selectString, oleConn);

				// try inefficient read of all at once with all rows
				oleDap.Fill(dataset);

        // close the connection directly
				oleConn.Close();
        
				// referencing tables as members is faster, less bec housekeeping
				DataTableCollection tablesCollection = dataset.Tables;
				// Exactly one result table is required, because the cached table and rows assume a
				// single result set.
				if (tablesCollection.Count < 1)
				{
					DPConnectionException cx = new DPConnectionException("Select string did not generate any data.");
					throw cx;
				}
				if (tablesCollection.Count > 1)
				{
					DPConnectionException cx = new DPConnectionException("Select string generated data for more then a single table.");
					throw cx;
				}
				table = tablesCollection[0];
				rows = table.Rows;
        
				// The flag is set last, so a failure anywhere above leaves the provider reporting
				// not connected.
				connectionIsOpen = true;
			}
			catch (DPConnectionException cx)
			{
				throw cx;
			}
			catch (OleDbException ox)
			{
				DPConnectionException cx = new DPConnectionException(ox.ToString());
				throw cx;
			}
			catch (ArgumentException ax)
			{
				DPConnectionException cx = new DPConnectionException(ax.ToString());
				throw cx;
			}
			catch (Exception ex)
			{
				throw ex;
			}
			finally
			{
				if (oleConn != null)
				{
					oleConn.Dispose();
				}
			}
		}


		/// <summary>
		/// Provide the necessary logic to terminate a database connection.
		/// </summary>
		public void CloseConnection()
		{
			// The loaded data is kept; only the flag is cleared. Reads still work, but
			// DoesFieldSourceExist then returns false.
			connectionIsOpen = false;
		}


		/// <summary>
		/// Provide the necessary logic to drop and open a new database connection.
		/// </summary>
		public void RefreshConnection()
		{
			connectionIsOpen = false;
      // Refreshing always reruns the query. If the reopen fails, the flag stays false, while table
      // and rows still point at the previous data.
      dataset = null; // dump the old set of data
      OpenConnection();
		}


		/// <summary>
		/// Indicates if database connection currently open
		/// </summary>
		/// <returns>bool</returns>
		public bool IsConnected()
		{
			return connectionIsOpen;
		}


		/// <summary>
		/// Does a field source exist in the data set?
		/// </summary>
		/// <param name="fieldSource">
		/// The fieldSource we want to know about - a column name or column index (string or int).
		/// </param>
		public bool DoesFieldSourceExist(object fieldSource)
		{
			// Column existence depends on the open flag, not only on whether a table exists.
			if (fieldSource == null || !connectionIsOpen)
			{
				return false;
			}

			bool exists = true;
			try
			{
				DataColumn column = GetDataColumn(fieldSource);
				if (column == null)
				{
					exists = false;
				}
			}
			catch (Exception)
			{
				exists = false;
			}
			return exists;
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
			int count = 0;
			try
			{
				// Before the first successful open, rows is null and the count is 0.
				count = rows.Count;
			}
			catch (Exception)
			{
				// do nothing
			}
			return count;
		}


		/// <summary>
		/// Return a boolean value to indicate the data type of the object referenced.
		/// As long as the field source is available, letting us retrieve primative types
		/// from the data set, we can safely say that we can deliver a number type.
		/// </summary>
		public bool IsNumberType(object fieldSource)
		{
			bool isNumber = false;
			try
			{
				DataColumn column = GetDataColumn(fieldSource);
				if (column != null)
				{
					Type columnsType = column.DataType;
					if (columnsType.FullName == "System.Decimal" ||
						columnsType.FullName == "System.Double" ||
						columnsType.FullName == "System.Int16" ||
						columnsType.FullName == "System.Int32" ||
						columnsType.FullName == "System.Int64" ||
						columnsType.FullName == "System.Single" ||
						columnsType.FullName == "System.UInt16" ||
						columnsType.FullName == "System.UInt32" ||
						columnsType.FullName == "System.UInt64" ||
						// DateTime values must be represented by their long Ticks... see
						// the GetValue and FindMinMaxValues methods.  So it really is a number type
						// inside this DataProvider.
						columnsType.FullName == "System.DateTime"
						)
					{
						isNumber = true;
					}
				}
			}
			catch (Exception)
			{
				// ignore exceptions
			}
			return isNumber;
		}


		/// <summary>
		/// Get the column from a given fieldSource.
		/// </summary>
		private DataColumn GetDataColumn(object fieldSource)
		{
			DataColumn column = null;
			try
			{
				// lookup the column according to the fieldSource
				if (fieldSource is string)
				{
					column = table.Columns[(string)fieldSource];
				}
				else if (fieldSource is int)
				{
					column = table.Columns[(int)fieldSource];
				}
			}
			catch (Exception)
			{
				// ignore exceptions
			}
			return column;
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
			// A negative bound scans every row. Otherwise the end is clamped to the last row, so a
			// range of 0..50 over 10 rows scans rows 0 through 9.
			if (startDataPoint < 0 || endDataPoint < 0)
			{
				startPoint = 0;
				// Calling this before opening throws here, outside the try block, because rows is
				// null.
				endPoint = rows.Count-1;
			}
			else
			{
				startPoint = startDataPoint;
				endPoint = Math.Min(endDataPoint, rows.Count-1);
			}

			// determine the min and max values
			try
			{
				// identify the column referenced by fieldSource
				DataColumn column = GetDataColumn(fieldSource);

				// step through the data and evaluate min and max
				if (column != null && rows.Count > 0)
				{
					bool firstValue = false;
					for (int idx=startPoint; idx<=endPoint; idx++)
					{
						object val = rows[idx][column];
						if (!(val is DBNull))
						{
							double value;
 							// Convert DateTime instances to their type, long, ticks value.
							if (val is DateTime)
							{
								// Dates compare as tick counts, which keeps them consistent with
								// GetValue.
								value = ((DateTime)val).Ticks;
							}
							else
							{
								value = Convert.ToDouble(val);
							}
							
							if (!firstValue)
							{
								firstValue = true;
								maxValue = value;
								minValue = value;
							}
							else
							{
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
			// Bad lookups, out-of-range rows and null cells return 0.
			double val = 0;
			try
			{
				// locate the right column
				DataColumn column = GetDataColumn(fieldSource);

				// get the desired cell value
				if (column != null && dataPoint >= 0 && dataPoint < rows.Count)
				{
					// use rows property to browse column values
					object cell = rows[dataPoint][column];

					// make sure the cell doesn't come back NULL
					if (!(cell is DBNull))
					{
						// convert DataTime instances to their Ticks value
						if (cell is DateTime)
						{
							val = ((DateTime)cell).Ticks;
						}
						else
						{
							val = Convert.ToDouble(cell);
						}
					}
				}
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
				// locate the right column
				DataColumn column = GetDataColumn(fieldSource);

				if (column != null && dataPoint >= 0 && dataPoint < rows.Count)
				{
					// use rows property to browse column values
					object cell = rows[dataPoint][column];

					// make sure the cell doesn't come back NULL
					if (!(cell is DBNull))
					{
						label = cell.ToString();
					}
				}
			}
			catch (Exception)
			{
				// do nothing
			}
			return label;
		}

		#endregion

	}
	#endregion
}
