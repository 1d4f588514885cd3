/*
 * Compares any two numbers convertible to double by their double values.
 */
using System;
using System.Collections;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Orders numbers by value.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class NumericComparer : IComparer
	{
		public static readonly NumericComparer Default = new NumericComparer();

		public int Compare(object x, object y)
		{
			return Convert.ToDouble(x).CompareTo(Convert.ToDouble(y));
		}
	}
}
