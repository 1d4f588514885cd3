using System;
using System.Collections.Specialized;
using System.Text;
using System.Collections;

namespace ComCtrlsNet
{
    /// <summary>
    /// Converts between delimited text and two-dimensional string arrays. The static methods do all
    /// the work and never read the instance field.
    /// </summary>
    public class ConvertCsv
    {
        private string _text;

        #region Constructors
        /// <summary>
        /// Takes a single block of text
        /// </summary>
        /// <param name="text">Text to be converted</param>
        public ConvertCsv(string text)
        {
            _text = text;
        }
        #endregion

        #region "Public Methods"
        /// <summary>
        /// Converts an array to a string, with the specified delimiter and line separator.
        /// The array can be loaded either by the first dimension, or by the second, specified by firstDimensionIsRow.
        /// </summary>
        /// <param name="stringArray">The string array to be converted</param>
        /// <param name="delimiter">Delimiter/separator</param>
        /// <param name="lineSeparator">New line character/symbol</param>
        /// <param name="firstDimensionIsRow">Indicated whether to load first dimension or second dimension into row</param>
        /// <returns>String from data with delimiter and new line characters</returns>
        public static string ArrayToCsv(string[,] stringArray, string delimiter, string lineSeparator, char textQualifier,
            bool firstDimensionIsRow)
        {
            StringBuilder returnString = new StringBuilder();

            // If firstDimensionIsRow, the first row will be the first dimension and the column will be the second dimension.
            // Otherwise, the first row will be the second dimension and the column will be the first dimension.
            int rowOrder = firstDimensionIsRow ? 0 : 1;
            int rowEntry = firstDimensionIsRow ? 1 : 0;
            bool firstRow = true;
            bool firstRowEntry = true;

            // A null array produces an empty string.
            if (stringArray != null)
            {
                // Bounds are read with GetLowerBound and GetUpperBound, so arrays with non-zero
                // lower bounds are also walked completely.
                for (int row = stringArray.GetLowerBound(rowOrder); row <=
                    stringArray.GetUpperBound(rowOrder); ++row)
                {
                    firstRowEntry = true;
                    // Separators are written before every line and field except the first, so
                    // there is no leading or trailing separator.
                    if (firstRow)
                        firstRow = false;
                    else
                        returnString.Append(lineSeparator);
                    for (int column = stringArray.GetLowerBound(rowEntry); column <=
                        stringArray.GetUpperBound(rowEntry); ++column)
                    {
                        if (firstRowEntry)
                            firstRowEntry = false;
                        else
                            returnString.Append(delimiter);
                        string stringToAppend = null;
                        if (firstDimensionIsRow)
                        {
                            stringToAppend = stringArray[row, column];
                        }
                        else
                        {
                            stringToAppend = stringArray[column, row];
                        }
                        // Only values that contain the delimiter, the line separator or the qualifier
                        // are wrapped in the qualifier. A
                        // null value appends nothing, so it gives an empty field.
                        if ((stringToAppend != null) && (stringToAppend.Length > 0) && 
                            ((stringToAppend.IndexOf(delimiter) > -1) ||
                            (stringToAppend.IndexOf(lineSeparator) > -1) ||
                            (stringToAppend.IndexOf(textQualifier) > -1)))
                        {
                            stringToAppend = textQualifier + stringToAppend + textQualifier;
                        }
                        returnString.Append(stringToAppend);
                    }
                }
            }

            return returnString.ToString();
        }
        /// <summary>
        /// Converts a CSV string to a 2d array.
        /// </summary>
        /// <param name="text">CSV text to be converted</param>
        /// <param name="delimiter">Delimiter/separator</param>
        /// <param name="lineSeparator">New line character/symbol</param>
        /// <param name="textQualifier">Text qualifier/grouping character/symbol</param>
        public static string[,] CSVToArray(string text, string delimiter, string lineSeparator, char textQualifier)
        {
            return CSVToArray(text, delimiter, lineSeparator, textQualifier, false, null);
        }
        /// <summary>
        /// Convert CSV to array.
        /// </summary>
        /// <param name="ignoreEmptyLines">If true, any lines that are the empty string will not be added to data</param>
        /// <param name="emptyFieldValue">Value used for fields missing from rows shorter than the longest row.
        /// </param>
        public static string[,] CSVToArray(string text, string delimiter, string lineSeparator, char textQualifier, bool ignoreEmptyLines, string emptyFieldValue)
        {
            // A null text also ends up as a 0x0 array, because the row split returns no rows for
            // null.
            if (text != "")
            {
                // Qualifiers are kept at this stage so that the field split below can still see
                // them and ignore delimiters inside quoted fields.
                StringCollection tempRows = RowsFromCSV(text, lineSeparator, textQualifier, false);
                ArrayList tempFields = new ArrayList();
                int longestField = 0;
                for (int i = 0; i < tempRows.Count; ++i)
                {
                    StringCollection tempCollection = RowsFromCSV(tempRows[i], delimiter, textQualifier, true);
                    // An empty line yields zero fields, because the field split returns an empty
                    // collection for "". So only rows like that are dropped when ignoreEmptyLines
                    // is set.
                    if (tempCollection.Count > 0 || !ignoreEmptyLines)
                    {
                        tempFields.Add(tempCollection);
                        longestField = Math.Max(longestField, tempCollection.Count);
                    }
                }
                // The width is the longest row, and shorter rows are padded. For example, rows of
                // 3 fields and 1 field give a 2x3 array with two emptyFieldValue cells.
                string[,] returnArray = new string[tempFields.Count, longestField];
                for (int i = 0; i < returnArray.GetLength(0); ++i)
                {
                    for (int j = 0; j < returnArray.GetLength(1); ++j)
                    {
                        if (j < ((StringCollection)tempFields[i]).Count)
                        {
                            returnArray[i, j] = ((StringCollection)tempFields[i])[j];
                        }
                        else
                        {
                            returnArray[i, j] = emptyFieldValue;
                        }
                    }
                }
                return returnArray;
            }
            else
            {
                // An empty text gives an empty array rather than null, so callers can always use
                // GetLength.
                return new string[0, 0];
            }
        }
        #endregion

        #region "Private Methods"

        /// <summary>
        /// Breaks a block of (CSV) text into rows based on the specified line separator.
        /// Any instance of the separator within the specified text qualifier is ignored as a separator.
        /// </summary>
        /// <param name="text">CSV text to be converted</param>
        /// <param name="lineSeparator">New line character/symbol</param>
        /// <param name="textQualifier">Text qualifier/grouping character/symbol</param>
        /// <param name="removeTextQualifier">If true, text qualifiers are stripped from start and end of block</param>
        /// <returns>collection of rows from block of csv text</returns>
        private static StringCollection RowsFromCSV(string text, string lineSeparator, char textQualifier, bool removeTextQualifier)
        {
            StringCollection tempRows = new StringCollection();
            int offset = 0;

            if ((text != null) && (text != ""))
            {
                for (int position = 0; position < text.Length; position++)
                {
                    // Check if we have reached a qualifier
                    if (text[position] == textQualifier)
                    {
                        // Skip everything inside the qualifiers
                        position = text.IndexOf(textQualifier, position + 1);
                        // With no closing qualifier, everything from the opening one to the end
                        // belongs to the current row, and the loop ends.
                        if (position < 0)
                        {
                            // Rest of string is within qualifiers.
                            position = text.Length;
                        }
                    }
                    // Check if we have reached a line separator
                    else if ((text.Length >= position + lineSeparator.Length) &&
                        (text.Substring(position, lineSeparator.Length) == lineSeparator))
                    {
                        // Add a row
                        tempRows.Add(text.Substring(offset, position - offset));
                        // Move read head to end of line separator
                        position += lineSeparator.Length - 1;
                        // Set the offset to the next character
                        offset = position + 1;
                    }
                }

                // If string doesn't end with last line separator, then there is 
                // one line left between the offset and the end of the string.
                if (removeTextQualifier || !text.EndsWith(lineSeparator))
                {
                    // For rows, text that ends exactly on a separator has already had its last row
                    // added, so only an unterminated tail is added here; for fields, an empty last
                    // field is added too.
                    tempRows.Add(text.Substring(offset));
                }
                // If last line is empty, it does not count as a row
                // This happens if a file has a newline at the end!
                if (!removeTextQualifier && tempRows.Count > 0 && tempRows[tempRows.Count - 1].Length == 0)
                {
                    // Only one trailing empty row is dropped. For example, "a,b\n\n" with "\n"
                    // gives the rows "a,b" and "", and the "" is removed, leaving one row.
                    tempRows.RemoveAt(tempRows.Count - 1);
                }
                // Lop off the text qualifiers if required
                if (removeTextQualifier)
                {
                    for (int i = 0; i < tempRows.Count; ++i)
                    {
                        if ((tempRows[i] != null) && (tempRows[i].Length > 0) &&
                            (tempRows[i][0] == textQualifier) &&
                            (tempRows[i][tempRows[i].Length - 1] == textQualifier))
                        {
                            // One qualifier is removed from each end, and only when both ends
                            // carry it. For example, "\"x,y\"" becomes "x,y", while "\"x" is left
                            // as it is.
                            tempRows[i] = tempRows[i].Substring(1, tempRows[i].Length - 2);
                        }
                    }
                }
            }

            return tempRows;
        }
        #endregion
    }
}
