/*
 * Orders strings naturally: runs of digits at the same position in both strings are compared by
 * value, not character by character, so "file2" sorts before "file10". The instance comparer wraps
 * the static CompareText, ignores case, applies a sort direction and handles nulls itself.
 * CompareStringNumbers compares the digit runs for CompareText.
 */
using System;
using System.Text;
using System.Collections;

namespace ComCtrlsNet
{
    public class StringComparerEx : IComparer
    {
        /// <summary>
        /// True sorts ascending. False negates every string result and also moves nulls to the
        /// other end.
        /// </summary>
        protected bool _ascending;

        public StringComparerEx()
            : this(true)
        {
        }

        public StringComparerEx(bool ascending)
        {
            _ascending = ascending;
        }

        public int Compare(object x, object y)
        {
            if (x == y) return 0;
            // A non-string argument becomes null here, so it sorts like null, and two different
            // non-string objects compare as equal.
            string sx = x as string,
            sy = y as string;
            if (sx == sy || sx == null && sy == null) return 0;
            // In ascending order nulls go after every string (1 for a null x); descending puts
            // them first. CompareText does the opposite and always sorts null first.
            if (sx == null)
                if (!_ascending) return -1;
                else return 1;
            if (sy == null)
                if (!_ascending) return 1;
                else return -1;
            // Digit-aware and case-insensitive.
            int result = CompareText(sx, sy, true, false);
            if (!_ascending) return result * -1;
            return result;
        }

        /// <summary>
        /// Compares two digit strings by value by left-padding the shorter one with zeros to equal
        /// length and then comparing the strings. For example, "9" and "12" become "09" and "12",
        /// giving a negative result. Leading zeros therefore do not count: "007" equals "7". A null
        /// sorts before any string.
        /// </summary>
        public static int CompareStringNumbers(string num1, string num2)
        {
            if (num1 == num2) return 0; // also if both are null
            if (num1 != null && num2 != null)
            {
                if (num1.Length > num2.Length)
                {
                    StringBuilder sb = new StringBuilder(num1.Length);
                    sb.Append('0', num1.Length - num2.Length);
                    sb.Append(num2);
                    num2 = sb.ToString();
                }
                else if (num1.Length < num2.Length)
                {
                    StringBuilder sb = new StringBuilder(num2.Length);
                    sb.Append('0', num2.Length - num1.Length);
                    sb.Append(num1);
                    num1 = sb.ToString();
                }
                return num1.CompareTo(num2);
            }
            if (num1 == null) return -1;
            if (num2 == null) return 1;
            throw new Exception("CompareStringNumbers failed.");
        }

        /// <summary>
        /// Lower-cases both texts unless caseSensitive is set and puts null before any string. With
        /// withNumber it walks both texts side by side; otherwise it falls through to
        /// string.CompareTo at the end.
        /// </summary>
        public static int CompareText(string textX, string textY, bool withNumber, bool caseSensitive)
        {
            try
            {
                if (!caseSensitive)
                {
                    if (textX != null) textX = textX.ToLower();
                    if (textY != null) textY = textY.ToLower();
                }
                if (textX == textY) return 0; // also if both are null
                if (textX == null && textY == null) return 0;
                if (textX == null) return -1;
                if (textY == null) return 1;
                if (withNumber)
                {
                    int indexX = 0,
                        indexY = 0;
                    for (
                        ; textX.Length > indexX && textY.Length > indexY
                        ; indexX++, indexY++)
                    {
                        // Both positions start a digit run, so each run is read whole and compared
                        // by value.
                        if (char.IsDigit(textX[indexX]) && char.IsDigit(textY[indexY]))
                        {
                            string numX = "", numY = "";
                            for (; indexX < textX.Length && char.IsDigit(textX[indexX]); indexX++)
                                numX += textX[indexX];
                            // Steps back onto the last digit because the outer loop's increment
                            // will move past it.
                            indexX--;
                            for (; indexY < textY.Length && char.IsDigit(textY[indexY]); indexY++)
                                numY += textY[indexY];
                            indexY--;
                            int v = CompareStringNumbers(numX, numY);
                            if (v != 0)
                                return v;
                            continue;
                        }
                        // Other characters compare by char code, so with case kept 'B' (66) sorts
                        // before 'a' (97).
                        if (textX[indexX] != textY[indexY])
                            return textX[indexX].CompareTo(textY[indexY]);
                    }
                    // When the texts match up to where one ends, the shorter sorts first ("abc"
                    // before "abcd"). Runs differing only in leading zeros, as in "a01" and "a1",
                    // give 0.
                    if (textX.Length == indexX && textY.Length == indexY) return 0;
                    if (textX.Length == indexX) return -1;
                    return 1;
                }
            }
            catch (Exception ex)
            {
                throw ex;
            }
            return textX.CompareTo(textY);
        }
    }
}
