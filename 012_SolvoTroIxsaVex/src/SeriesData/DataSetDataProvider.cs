using System;
using System.Data;
using System.Data.OleDb;

namespace SolvoTro.IxsaVex.SeriesData
{
	#region DataSetDataProvider Class

	/// <summary>
	/// Maps data points in a table of a DataSet to retrieve values.
	/// </summary>
	[CLSCompliant(true)]
	public class DataSetDataProvider : IDataProvider, IConnection, IDataRetrieve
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
		/// The dataset that the data comes from. Old or populated with new entries.
		/// </summary>
		private System.Data.DataSet dataset = null;

		/// <summary>
		/// A table within the dataset. Provides better speed by providing a direct reference.
		/// </summary>
		private DataTable table = null;

		/// <summary>
		/// A rows collection, in the context of the above table. Provides better speed by providing a direct reference.
		/// </summary>
		private DataRowCollection rows = null;

		#endregion


		#region DataSetDataProvider Class - Property Definitions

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

		/// <summary>
		/// A member string of the object use to obtain series data
		/// from an empty dataset.
		/// </summary>
		/// <value>Description not available</value>
		public System.Data.DataSet DataSet
		{
			get
			{
				return dataset;
			}
			set
			{
				InitializeDataSet(value);
			}
		}



		#endregion DataSetDataProvider Class - Property Definitions


		#region --- Constructors ---

		/// <summary>
		/// Description not available
		/// </summary>
		public DataSetDataProvider()
		{
		}


		/// <summary>
		/// Description not available
		/// </summary>
		public DataSetDataProvider(DataSet ds)
		{
			InitializeDataSet(ds);
		}

		#endregion


		#region --- Support Methods ---

		/// <summary>
		/// Description not available
		/// </summary>
		public void InitializeDataSet(DataSet ds)
		{
		  // Replacing the data set always clears the cached table and rows first, so a failed
		  // lookup below leaves the provider disconnected instead of pointing at a table from the
		  // previous data set.
		  dataset = ds;
			table = null;
			rows = null;
			try
			{
        // Only the first table is bound; a null or table-less data set is swallowed here and
        // IsConnected then reports false.
        InitializeTable(0);
			}
			catch (Exception)
			{
				// just do nothing
			}
		}


		/// <summary>
		/// Description not available
		/// </summary>
		public void InitializeTable(int tableNumber)
		{
			try
			{
				DataTableCollection tablesCollection = dataset.Tables;
				// A tableNumber of N needs at least N+1 tables; for example, index 2 requires
				// three tables.
				if (tablesCollection.Count < tableNumber+1)
				{
					DPConnectionException notEnoughTables = new DPConnectionException("specified tableNumber does not exist in the table collection.");
					throw notEnoughTables;
				}
        
				// Table and rows are cached together, and every read method indexes rows directly,
				// so they must always change as a pair.
				table = tablesCollection[tableNumber];
				rows = table.Rows;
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
			// Connected here means only that a table has been bound; no database connection is
			// involved.
			if (table == null)
			{
				return false;
			}
			else
			{
				return true;
			}
		}


		/// <summary>
		/// Does a field source exist in the data set?
		/// </summary>
		/// <param name="fieldSource">
		/// The fieldSource we want to know about - a column name or column index (string or int).
		/// </param>
		public bool DoesFieldSourceExist(object fieldSource)
		{
			if (fieldSource == null || !this.IsConnected())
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
				// When no table is bound, rows is null and the count falls back to zero instead of
				// throwing.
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
					// Numeric checks compare full type names, so a type not listed here, such as
					// Byte, reports as non-numeric.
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
					// A name that is not found yields null and an index out of range throws; both
					// end up returning null.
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
			// If either bound is negative, the whole table is scanned. Otherwise the end is
			// clamped to the last row, so with 5 rows, a range of 2..99 scans rows 2 through 4.
			if (startDataPoint < 0 || endDataPoint < 0)
			{
				startPoint = 0;
				// With no table bound, rows is null and the exception is thrown here, outside the
				// try block, so it reaches the caller.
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
					// Null cells are skipped, and the first non-null value seeds both min and max.
					// If every cell is null, both stay 0.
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
								// DateTime values are measured in ticks so dates can share a
								// numeric axis with other values, for example one day is
								// 864000000000 ticks.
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
			// A missing column, an out-of-range row, a null cell or a failed conversion all return
			// 0, which cannot be told apart from a real zero.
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
			// Null is returned for a missing column, an out-of-range row or a null cell.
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
