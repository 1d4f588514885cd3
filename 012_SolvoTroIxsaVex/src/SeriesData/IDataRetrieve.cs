using System;

namespace SolvoTro.IxsaVex.SeriesData
{
	/// <summary>
	/// The interface IDataRetrieve is implemented by the various connection objects
	/// such as OleDBConnection, etc. in order to access data for the chart functions
	/// </summary>
    [CLSCompliant(true)]
    public interface IDataRetrieve
	{
        /// <summary>
        /// Number of data points available for the field source.
        /// </summary>
        int DataPointCount(object fieldSource);

        /// <summary>
        /// Reports the minimum and maximum over the data point range from startDataPoint to
        /// endDataPoint.
        /// </summary>
        void FindMinMaxValues(object fieldSource, int startDataPoint, 
                   int endDataPoint, out double minValue, out double maxValue);

        double GetValue(object fieldSource, int dataPoint);

        string GetLabel(object fieldSource,int dataPoint);
    }
}
