using System;
using System.Collections;

namespace ELDENIA.DataStore.Engine
{
	/// <summary>
	/// Orders types by name; a type and its name compare equal, so a sorted type array can be
	/// searched by element name.
	/// </summary>
	[System.Runtime.InteropServices.ComVisible(false)]
	public class TypeComparer : IComparer
	{
		public static readonly TypeComparer Default = new TypeComparer();

		public int Compare(object x, object y)
		{
			return string.CompareOrdinal(NameOf(x), NameOf(y));
		}

		private static string NameOf(object value)
		{
			Type type = value as Type;
			return (type != null) ? type.Name : (string)value;
		}
	}
}
