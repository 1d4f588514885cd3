using System;
using System.Data;

namespace SolvoTro.IxsaVex.SeriesData
{
	#region DataViewDataProvider Class

	/// <summary>
	/// Maps data points in a DataView to retrieve values.
	/// </summary>
	[CLSCompliant(true)]
	public class DataViewDataProvider : IDataProvider, IConnection, IDataRetrieve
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
		/// The dataView that the data comes from. Somehow established in this provider.
		/// </summary>
		private System.Data.DataView dataView = null;

		#endregion


		#region DataViewDataProvider Class - Property Definitions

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
		/// from an empty dataView.
		/// </summary>
		/// <value>Description not available</value>
		public System.Data.DataView DataView
		{
			get
			{
				return dataView;
			}
			set
			{
				InitializeDataView(value);
			}
		}



		#endregion DataViewDataProvider Class - Property Definitions


		#region --- Constructors ---

		/// <summary>
		/// Description not available
		/// </summary>
		public DataViewDataProvider()
		{
		}


		/// <summary>
		/// Description not available
		/// </summary>
		public DataViewDataProvider(DataView dv)
		{
			InitializeDataView(dv);
		}

		#endregion


		#region --- Support Methods ---

		/// <summary>
		/// Description not available
		/// </summary>
		public void InitializeDataView(DataView dv)
		{
		  // Unlike the data set provider, nothing is validated here; a null view simply makes
		  // IsConnected false.
		  dataView = dv;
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
			if (dataView == null)
			{
				return false;
			}
			else
			{
				return true;
			}
		}


		/// <summary>
		/// Does a field source exist in the data view?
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
		/// Indicates how many data points are available in the data view. The fieldSource argument is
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
				// Count reflects the view's current filter and sort, so data point indices are
				// positions in the view, not rows of the table.
				count = dataView.Count;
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
		/// from the data view, we can safely say that we can deliver a number type.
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
					// Columns are looked up on the underlying table, so a column stays visible
					// even when the view is filtered.
					column = dataView.Table.Columns[(string)fieldSource];
				}
				else if (fieldSource is int)
				{
					column = dataView.Table.Columns[(int)fieldSource];
				}
			}
			catch (Exception)
			{
				// ignore exceptions
			}
			return column;
		}


		/// <summary>
		/// Get the column Index from a given fieldSource. This method
		/// returns -1 when column index can not be located.
		/// </summary>
		private int GetDataColumnIndex(object fieldSource)
		{
			int columnIdx = -1;
			try
			{
				// lookup the column according to the fieldSource
				if (fieldSource is string)
				{
					// IndexOf returns -1 for an unknown name, which matches this method's
					// not-found value.
					columnIdx = dataView.Table.Columns.IndexOf((string)fieldSource);
				}
				else if (fieldSource is int && (int)fieldSource < dataView.Table.Columns.Count)
				{
					columnIdx = (int)fieldSource;
				}
			}
			catch (Exception)
			{
				// ignore exceptions
			}
			return columnIdx;
		}


		/// <summary>
		/// Find the minimum and maximum values contained within the given fieldSource and data point range.
		/// </summary>
		/// <param name="fieldSource">fieldSource is a key that tells us what column to fetch values from.</param>
		/// <param name="startDataPoint">First row indicated to include in range.  Value of -1 means start at low end of data.</param>
		/// <param name="endDataPoint">First row indicated to exclude from range.  Value of -1 means include all rows in low end of table.</param>
		public void FindMinMaxValues(object fieldSource, int startDataPoint, int endDataPoint, out double minValue, out double maxValue)
		{
			// set return values to meaningless defaults
			minValue = 0;
			maxValue = 0;

			// evalute the start and end data points and adjust as necessary
			int startPoint = 0;
			int endPoint = 0;
			// A negative bound means the whole view. Otherwise the end is clamped, so with 3
			// visible rows a range of 1..10 scans rows 1 and 2.
			if (startDataPoint < 0 || endDataPoint < 0)
			{
				startPoint = 0;
				// A null view throws here, before the try block, so the caller receives the
				// exception.
				endPoint = dataView.Count-1;
			}
			else
			{
				startPoint = startDataPoint;
				endPoint = Math.Min(endDataPoint, dataView.Count-1);
			}

			// determine the min and max values
			try
			{
				// identify the column referenced by fieldSource
				int columnIdx = GetDataColumnIndex(fieldSource);

				// step through the data and evaluate min and max
				if (-1 != columnIdx && dataView.Count > 0)
				{
					bool firstValue = false;
					for (int idx=startPoint; idx<=endPoint; idx++)
					{
						// Rows are read through the view, so filtering and sort order decide which
						// values take part.
						object val = dataView[idx][columnIdx];
						if (!(val is DBNull))
						{
							double value;
 							// Convert DateTime instances to their type, long, ticks value.
							if (val is DateTime)
							{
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
			// A missing column, an out-of-range row, a null cell or a failed conversion all yield
			// 0.
			double val = 0;
			try
			{
				// locate the right column
				int columnIdx = GetDataColumnIndex(fieldSource);

				// get the desired cell value
				if (-1 != columnIdx && dataPoint >= 0 && dataPoint < dataView.Count)
				{
					// use rows property to browse column values
					object cell = dataView[dataPoint][columnIdx];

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
				int columnIdx = GetDataColumnIndex(fieldSource);

				if (-1 != columnIdx && dataPoint >= 0 && dataPoint < dataView.Count)
				{
					// use rows property to browse column values
					object cell = dataView[dataPoint][columnIdx];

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
