/*
 * Parses and formats a trigger value string such as "Range(1, 5)", "Fixed(3)" or "Default". The
 * constructor parses at once, and ToString writes the same form back.
 */
using System;
using System.Text.RegularExpressions;
using System.Globalization;

namespace ELDENIA.Arena.UI.ToolWindows.Visualization
{
    public class TriggerValue
    {
        public TriggerValue(string value)
        {
            FromString(value);
        }
        public TriggerValueType Type { get; set; }
        public string Value { get; set; }
        public double Min { get; set; }
        public double Max { get; set; }

        public void FromString(string value)
        {
            // Not anchored, so the first Range, Fixed or Default anywhere in the string counts; if
            // nothing matches, all properties keep their defaults.
            Regex reg = new Regex("(?<type>Range|Fixed|Default)(\\((?<p1>.*),(?<p2>.*)\\)|\\((?<p1>.*)\\)|)");
            Match m =reg.Match(value);
            if (m.Success)
            {
                this.Type = (TriggerValueType)Enum.Parse(typeof(TriggerValueType), m.Groups["type"].Value);
                switch (this.Type)
                {
                    case TriggerValueType.Fixed:
                        // A comma inside the parentheses, e.g. "Fixed(1,2)", matches the two-value
                        // form and keeps only "1".
                        this.Value = m.Groups["p1"].Value;
                        break;
                    case TriggerValueType.Range:
                        // Both bounds must parse with the invariant culture, or this throws.
                        this.Min = double.Parse(m.Groups["p1"].Value, CultureInfo.InvariantCulture);
                        this.Max = double.Parse(m.Groups["p2"].Value, CultureInfo.InvariantCulture);
                        break;
                }
            }
        }

        public override string ToString()
        {
            string strValue = this.Type.ToString();
            switch (this.Type)
            {
                case TriggerValueType.Range:
                    // Writes the bounds in invariant culture, so FromString can read them back.
                    strValue += string.Format("({0}, {1})", Min.ToString(CultureInfo.InvariantCulture), Max.ToString(CultureInfo.InvariantCulture));
                    break;
                case TriggerValueType.Fixed:
                    strValue += string.Format("({0})", Value);
                    break;
            }
            return strValue;
        }
    }
}
