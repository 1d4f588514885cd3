/*
 * Holds a string together with its optional long value, so mixed numeric and text entries can be
 * sorted. Two numbers compare by value, and two texts compare with string.Compare. In a mixed pair
 * the text is compared against "0", whatever the number is. An instance can be built from a long
 * or from a string, and a null string becomes empty with no number.
 */
using System;

namespace TorvaZa.SolviTo.FTAManager.View
{
    class IntString : IComparable<IntString>
    {
        private string stringValue = string.Empty;
        private long? intValue = null;

        public IntString(long i)
        {
            intValue = i;
            stringValue = i.ToString();
        }

        public IntString(string s)
        {
            SetStringValue(s);
        }

        public override string ToString()
        {
            return stringValue;
        }

        /// <summary>
        /// Null is handled first because Convert.ToInt64 turns a null string into 0, which would
        /// make it look numeric. For example, "12" gives 12, while "1.5", "abc" and an empty string
        /// throw and leave no number.
        /// </summary>
        private void SetStringValue(string value)
        {
            if (null == value)
            {
                stringValue = String.Empty;
                intValue = null;
            }
            else
            {
                stringValue = value;
                try
                {
                    intValue = Convert.ToInt64(stringValue);
                }
                catch
                {
                    intValue = null;
                }
            }
        }

        public bool IsValidInteger
        {
            get
            {
                return intValue.HasValue;
            }
        }

        #region IComparable<IntString> Members

        /// <summary>
        /// Requires other to be non-null. Numeric pairs differ from text order: 3 against 10 gives
        /// -1, while "3" against "10" as strings would not. For numeric 5 against "abc", the result
        /// is string.Compare("0", "abc").
        /// </summary>
        public int CompareTo(IntString other)
        {
            if (this.IsValidInteger && other.IsValidInteger)
            {
                // numeric comparison between 2 ints
                if ((this.intValue < other.intValue) && (this.intValue.HasValue && other.intValue.HasValue))
                {
                    return -1;
                }
                if ((this.intValue > other.intValue) && (this.intValue.HasValue && other.intValue.HasValue))
                {
                    return 1;
                }
                if ((this.intValue == other.intValue) && (this.intValue.HasValue == other.intValue.HasValue))
                {
                    return 0;
                }
            }
            else if (!this.IsValidInteger && !other.IsValidInteger)
            {
                // string comparison between 2 non ints
                return string.Compare(this.stringValue, other.stringValue);
            }
            else if (this.IsValidInteger && !other.IsValidInteger)
            {
                // should always get this on an fa case
                return string.Compare("0", other.stringValue);
            }

            // give up and do a string compare
            return string.Compare(this.stringValue, "0");
        }

        #endregion
    }
}
