using System;
using SolvoTro.IxsaVex.SeriesData;

namespace SolvoTro.IxsaVex.Charting
{
	/// <summary>
	/// DataPointSorter provides sorting of data points within the series class.
	/// </summary>
	[CLSCompliant(true)]
	public class DataPointSorter
	{
		/// <summary>
		/// Constructor.
		/// </summary>
		public DataPointSorter()
		{
		}

        /// <summary>
        /// Sorts a series' data points by their values along the given component,
        /// largest first, and returns the sorted indices on which to use GetValue()
        /// and GetLabel().
        /// </summary>
		public int[] Sort(Series s, SeriesComponent comp, int dpStart, int dpEnd)
		{
			// Both ends are inclusive, so dpStart 2 and dpEnd 5 give 4 points.
			int numDp = dpEnd - dpStart + 1;
			var sortArray = new System.Collections.ArrayList();

			for (int i = dpStart; i <= dpEnd; i++)
			{
				sortArray.Add(new SortObject(i, s.GetValue(comp, i)));
			}
			// ArrayList.Sort is not stable, so points with equal values may come out in any order.
			sortArray.Sort();

			var sorted = new int[numDp];
			for (uint i = 0; i < numDp; i++)
			{
				sorted[i] = ((SortObject)sortArray[(int)i]).index;
			}

			return sorted;
		}

		protected class SortObject : IComparable
		{
			internal int index;
			internal double val;

			public SortObject(int i, double v)
			{
				index = i;
				val = v;
			}

			public int CompareTo(object obj)
			{
				// The result is reversed: a smaller value sorts after a larger one, which gives
				// largest first.
				return val == ((SortObject)obj).val ? 0 : (val < ((SortObject)obj).val ? 1 : -1);
			}
		}
	}
}
