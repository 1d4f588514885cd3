using System;
using System.Collections;
using System.Collections.Generic;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Compares property values: text without regard to case (so "Queue 1" and "queue 1" are the
	/// same name), other values through IComparable; empty values first. Descending reverses it.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class Comparer : IComparer, IComparer<object>
	{
		public static readonly Comparer DefaultComparer = new Comparer(Sort.Ascending);

		private Sort m_sort;

		public Comparer(Sort sort)
		{
			m_sort = sort;
		}

		public int Compare(object x, object y)
		{
			int result;
			if (Convertible.IsEmpty(x) || Convertible.IsEmpty(y))
				result = (Convertible.IsEmpty(x) ? 0 : 1) - (Convertible.IsEmpty(y) ? 0 : 1);
			else if (x is string && y is string)
				result = string.Compare((string)x, (string)y, StringComparison.OrdinalIgnoreCase);
			else if (x is IComparable && x.GetType() == y.GetType())
				result = ((IComparable)x).CompareTo(y);
			else
				result = string.Compare(Convert.ToString(x, Convertible.UsedCulture), Convert.ToString(y, Convertible.UsedCulture), StringComparison.OrdinalIgnoreCase);
			return (m_sort == Sort.Descending) ? -result : result;
		}
	}
}
