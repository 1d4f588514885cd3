/*
 * Contract for writing a new value into one field source at a data point index.
 */
using System;

namespace SolvoTro.IxsaVex.SeriesData
{
    [CLSCompliant(true)]
	public interface IDataInsert
	{
        void SetValue(object fieldSource, int dataPoint, object newValue);
    }
}
