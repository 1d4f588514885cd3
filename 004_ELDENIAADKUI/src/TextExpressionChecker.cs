/*
 * Turns a rule string made of parenthesised groups, each holding a condition and an action joined
 * by "->", into the list of messages whose conditions hold. SplitParts cuts the string into groups
 * with FindPairedBrace, which skips quoted text through FindPairedQuote and FindPairedApostrophe.
 * EvaluateText then passes each condition to an ExpressionChecker and turns the action into text,
 * either through a keyword lookup on that checker or by stripping its surrounding quotes. A
 * matching group followed by "|" ends the scan, so such groups act as first-match alternatives.
 * StatesList reuses the same splitting to collect state names without evaluating them, and Split
 * offers quote-aware splitting that ExpressionChecker uses for resource keys.
 */
using System;
using System.Collections;

namespace ELDENIA.ADK.UI
{
    public class TextExpressionChecker
	{
		#region Constants

		private const string c_concat = "+";
		/// <summary>
		/// SplitParts appends this to a group that ends the string. EvaluateText stops after a
		/// matching row that ends with it.
		/// </summary>
		private const string c_stop = "|";
		/// <summary>
		/// Separates a group's condition from its action. A string without it yields null from
		/// EvaluateText and StatesList.
		/// </summary>
		private const string c_imply = "->";

		#endregion

		public TextExpressionChecker()
		{
		}

		/// <summary>
		/// Created lazily by the ExpressionChecker property. It is protected so a derived class can
		/// supply its own checker.
		/// </summary>
		protected ExpressionChecker _expressionEval;

		/// <summary>
		/// Checks if syntax of the textual expression is correct.
		/// </summary>
		/// <param name="expression">Expression to be checked.</param>
		/// <returns>True if expression syntax is OK, throws exception otherwise.</returns>
		public static bool CheckSyntax(string expression)
		{
            // Runs with evaluate false, so conditions are only parsed and actions are never
            // resolved. With handleExceptions false, errors raised while splitting propagate. A
            // null, empty or "->"-free string also returns true.
            new TextExpressionChecker().EvaluateText(expression, false, false);
			return true;
		}

		/// <summary>
		/// Checks if syntax of the textual expression is correct.
		/// </summary>
		/// <param name="expression">Expression to be checked.</param>
		/// <param name="errorDescription">Returns description of found error.</param>
		/// <returns>True if expression syntax is OK, False otherwise.</returns>
        public static bool CheckSyntax(string expression, out string errorDescription)
        {
            // Same check as the single-argument overload, but any exception becomes a false
            // result, with its message placed in errorDescription.
            try
            {
                new TextExpressionChecker().EvaluateText(expression, false, false);
                errorDescription = null;
                return true;
            }
            catch (Exception ex) 
            {
                errorDescription = ex.Message;
                return false;
            }
        }

		/// <summary>
		/// Splits textual expression into parts (phrases) delimited by "|" if next phrase starts with a brace.
		/// For each brace creates as separate part.
		/// I.e.: "This part|(This State)->msg|This phrase" becomes 3 parts: 
		/// "This part|", "(This State)->msg" and "This phrase".
		/// </summary>
		/// <param name="expression">Expression to be split.</param>
		/// <returns>An array of strings with expression parts.</returns>
		private static string[] SplitParts(string expression)
		{
			ArrayList expr = new ArrayList();

			// Each part runs from an opening "(" to its paired ")" plus the one character after
			// it. For example, ((A)->"x")|((B)->"y") gives ((A)->"x")| and ((B)->"y")|.
			// EvaluateText's substring arithmetic relies on that single trailing character.
			int start = expression.IndexOf("(", 0);
			int end = -1;

			while (start >= 0)
			{				
				if (start >= 0)
				{
					end = FindPairedBrace(expression, start);
				}

				if (start < end)
				{
					// When the closing brace is the last character there is nothing after it, so
					// c_stop is appended to keep each part one character longer than its group.
					if (expression.Length >= end + 2)
						expr.Add(expression.Substring(start, end - start + 2));
					else
						expr.Add(expression.Substring(start, end - start + 1) + c_stop);
				}

				// Resuming after the closing brace skips braces nested inside the group. Text
				// between groups that contains no "(" is dropped, and with no "(" at all the
				// result is empty.
				start = expression.IndexOf("(", end + 1);
			}
			return (string[])expr.ToArray(typeof(string));
		}

		/// <summary>
		/// Splits on separator but treats double-quoted (backslash-escaped) and apostrophe-quoted
		/// runs as opaque, so separators inside them are kept. Null or empty input gives null
		/// rather than an empty array.
		/// </summary>
		public static string[] Split(string expression, char separator)
		{
			if (expression == null)
				return null;
			if (expression == "")
				return null;

			ArrayList list = new ArrayList();
			int currPos = -1;
		    int lastSeparator = -1;

		    while (currPos < expression.Length - 1)
			{
                currPos++;
                if (expression[currPos] == separator)
                {
                    // Takes the text since the previous separator, so adjacent separators produce
                    // empty entries.
                    list.Add(expression.Substring(lastSeparator + 1, currPos - lastSeparator - 1));
                    lastSeparator = currPos;
                }
                else if (expression[currPos] == '"')
                    currPos = FindPairedQuote(expression, currPos);
                else if (expression[currPos] == '\'')
                    currPos = FindPairedApostrophe(expression, currPos);
				// Adds the tail once the scan reaches the last character. Example: splitting
				// RESOURCE."a.b" on '.' gives RESOURCE and "a.b" with its quotes kept, while "a."
				// gives a and an empty string.
				if (currPos == expression.Length - 1)
                    list.Add(expression.Substring(lastSeparator + 1));
			}
			return (string[]) list.ToArray(typeof (string));
		}


		/// <summary>
		/// Returns the index of the brace that closes the one at startingPosition. It counts only
		/// nested braces of the same kind and skips quoted text. For (a(b)c) from 0 the counter
		/// goes 1, 2, 1, 0 and 6 is returned.
		/// </summary>
		private static int FindPairedBrace(string expression, int startingPosition)
		{
			char opening = expression[startingPosition];
			char closing;
			switch (opening)
			{
				case '(':
					closing = ')';
					break;
				case '{':
					closing = '}';
					break;
				case '[':
					closing = ']';
					break;
				// Only (, { and [ are accepted as opening braces.
				default:
					throw new Exception("Cannot search paired brace for '" + opening + "' character");
			}
			int position = startingPosition;
			int bracesCounter = 1;
			do
			{
				position++;
				// Running past the end means the brace is unbalanced.
				if (position >= expression.Length)
					throw new Exception(string.Format("Paired brace for '{0}' is missing - wrong expression",
					                                  opening));
				if (expression[position] == opening)
					bracesCounter++;
				else if (expression[position] == closing)
					bracesCounter--;
				else if (expression[position] == '"')
					position = FindPairedQuote(expression, position);
				else if (expression[position] == '\'')
					position = FindPairedApostrophe(expression, position);
			} while (bracesCounter > 0);
			return position;
		}

		/// <summary>
		/// Returns the index of the next unescaped double quote. A backslash skips the character
		/// after it, so an escaped quote does not close the run. It throws when no closing quote is
		/// found, including when the text ends in a backslash.
		/// </summary>
		private static int FindPairedQuote(string expression, int startPosition)
		{
			int currPos = startPosition;
			while (currPos < expression.Length - 1)
			{
				currPos++;
				switch (expression[currPos])
				{
					case '"':
						return currPos;
					case '\\':
						currPos++;
						break;
				}
			}
			throw new Exception("Paired quotation mark is missing for mark on position " + startPosition + ".");
		}

		/// <summary>
		/// Returns the index of the first apostrophe after startPosition, or throws when the rest
		/// of the string has none.
		/// </summary>
		private static int FindPairedApostrophe(string expression, int startPosition)
		{
			int currPos = startPosition;
			while (currPos < expression.Length - 1)
			{
				currPos++;
				char ch = expression[currPos];
				if (ch == '\'')
				{
					if (expression.Length <= currPos + 1)
						return currPos;
					if (expression[currPos] + 1 == 39)
						currPos++;
					else
						return currPos;
				}
			}
			throw new Exception("Paired quotation mark is missing for mark on position " + startPosition + ".");
		}

        /// <summary>
        /// Virtual so a derived class can substitute its own evaluator. The default instance is
        /// built on first access and reused for every later call.
        /// </summary>
        public virtual ExpressionChecker ExpressionChecker
        {
            get
            {
                if (this._expressionEval == null)
                    this._expressionEval = new ExpressionChecker();
                return _expressionEval;
            }
        }

		/// <summary>
		/// This method evaluate expression textually.
		/// Expression looks like "((ExpressionToBeEvaluated)->HintToDisplayIfTrue)".
		/// Example: "(!StateName)->You need to...|(StateName)->You have...".
		/// HintToDisplayIfTrue can be string or static String resource. Example: "(StateName)->STATE.IdenificatorOfStaticResource"
		/// </summary>
		/// <param name="expression">Expression to be evaluated.</param>
		/// <returns>An array of string with strings to display.</returns>
		public string[] EvaluateText(string expression, bool evaluate, bool handleExceptions)
		{
			// Null, empty and "->"-free input all return null rather than an empty array, so
			// callers must check for null.
			if (expression == null)
				return null;
			if (expression == "")
				return null;

			if (expression.IndexOf(c_imply) == -1)
			    return null;

            ArrayList list;
			try
			{
				list = new ArrayList();
                // Errors from SplitParts, such as an unbalanced brace or quote, reach the outer
                // catch below.
                string[] rows = SplitParts(expression);
				
				foreach (string row in rows)
				{
					// A NullReferenceException inside one row drops only that row; other
					// exceptions abort the whole evaluation through the outer catch.
					try
					{
						int imp = row.IndexOf(c_imply);
						if (imp >= 0)
						{
                            // Skips the group's outer "(" and stops just before "->", so for
                            // ((A)->"x")| the condition is (A).
                            string condition = row.Substring(1,imp-1);
                            
                            // The three-argument call passes false as the default, so a condition
                            // that is empty or fails to evaluate counts as not holding.
                            if (evaluate)
						    {
                                // is this action enabled?
                                if (this.ExpressionChecker.EvaluateExpression(condition, false, true))
                                {
                                    // Takes the text after "->" without the group's closing ")"
                                    // and the trailing character from SplitParts. For ((A)->"x")|,
                                    // with length 11 and "->" at 4, the length is 11-2-2-4 = 3,
                                    // giving "x" with its quotes.
                                    string action = row.Substring(imp + c_imply.Length, row.Length - 2 - c_imply.Length - imp);
                                    string messageToDisplay = null;
                                    // Keywords are matched case-insensitively as prefixes in this
                                    // order, so the first keyword the action starts with decides
                                    // which lookup runs.
                                    if (action.Length >= ExpressionChecker.C_KEYWORD_STATE.Length && action.Substring(0, ExpressionChecker.C_KEYWORD_STATE.Length).ToUpper().Equals(ExpressionChecker.C_KEYWORD_STATE))
                                    {
                                        #region action is a State
                                        messageToDisplay = this.ExpressionChecker.EvaluateStateValueString(action, true);
                                        #endregion
                                    }
                                    else if (action.Length >= ExpressionChecker.C_KEYWORD_SERVICE.Length && action.Substring(0, ExpressionChecker.C_KEYWORD_SERVICE.Length).ToUpper().Equals(ExpressionChecker.C_KEYWORD_SERVICE))
                                    {
                                        #region action is a Service
                                        messageToDisplay = this.ExpressionChecker.EvaluateServiceValueString(action, true);
                                        #endregion
                                    }
                                    else if (action.Length >= ExpressionChecker.C_KEYWORD_TOOLWINDOW.Length && action.Substring(0, ExpressionChecker.C_KEYWORD_TOOLWINDOW.Length).ToUpper().Equals(ExpressionChecker.C_KEYWORD_TOOLWINDOW))
                                    {
                                        #region action is a ToolWindow
                                        messageToDisplay = this.ExpressionChecker.EvaluateToolWindowValueString(action, true);
                                        #endregion
                                    }
                                    else if (action.Length >= ExpressionChecker.C_KEYWORD_MANAGEMENT.Length && action.Substring(0, ExpressionChecker.C_KEYWORD_MANAGEMENT.Length).ToUpper().Equals(ExpressionChecker.C_KEYWORD_MANAGEMENT))
                                    {
                                        #region action is a Management
                                        messageToDisplay = this.ExpressionChecker.EvaluateManagementValueString(action, true);
                                        #endregion
                                    }
                                    else if (action.Length >= ExpressionChecker.C_KEYWORD_RESOURCE.Length && action.Substring(0, ExpressionChecker.C_KEYWORD_RESOURCE.Length).ToUpper().Equals(ExpressionChecker.C_KEYWORD_RESOURCE))
                                    {
                                        #region action is a Resource key
                                        messageToDisplay = this.ExpressionChecker.EvaluateResourceValueString(action, true);
                                        #endregion
                                    }
                                    else
                                    {
                                        #region action is a plain text
                                        // plain text
                                        messageToDisplay = action.Substring(1, action.Length - 2);
                                        #endregion
                                    }
                                    // Only null results are skipped. A plain-text action yields
                                    // its text without the first and last characters, so "x"
                                    // becomes x.
                                    if (messageToDisplay != null)
                                        list.Add(messageToDisplay);
                                    // A row ends with c_stop when "|" followed its group or it was
                                    // the last group. A matching row of that kind ends the scan,
                                    // and later groups are ignored.
                                    if (row.EndsWith(c_stop))
                                        break;
						        }
						    }
						    else
						    {
                                // this branch (evaluate==false) is only to test the syntax of the expression
								this.ExpressionChecker.EvaluateExpression(condition, false, false);
						    }
						}
					}
					catch(System.NullReferenceException)
					{}
				}
				// Messages come back in group order; an empty array means no condition held.
				return (string[]) list.ToArray(typeof (string));
            }
            catch (Exception ex)
            {
                // With handleExceptions, the error is reported and null is returned, the same
                // value given for empty input. Otherwise the error is rethrown, wrapped with the
                // expression text.
                if (handleExceptions)
                {
                    CReports.ReportError(string.Format("MenuService - error in expression '{0}'. {1}", expression, ex.Message), ex);
                    return null;
                }
                else
                    throw new Exception(string.Format("MenuService - error in expression '{0}'. {1}", expression, ex.Message), ex);
            }
		}


        /// <summary>
        /// Collects state names from every group's condition without evaluating anything and
        /// without stopping at "|". Names are appended per group with no de-duplication across
        /// groups, and the null-return rules match EvaluateText.
        /// </summary>
        public static string[] StatesList(string expression)
        {
           if (expression == null)
              return null;
           if (expression == "")
              return null;

           if (expression.IndexOf(c_imply) == -1)
              return null;

           ArrayList list = new ArrayList();
           string[] rows = SplitParts(expression);

           foreach (string row in rows)
           {
               int imp = row.IndexOf(c_imply);
               if (imp >= 0)
               {
                   // Same condition extraction as EvaluateText, so both methods agree on where a
                   // condition ends.
                   string condition = row.Substring(1, imp - 1);
                   string[] states = ELDENIA.ADK.UI.ExpressionChecker.StatesList(condition);
                   if (states != null && states.Length > 0)
                       list.AddRange(states);
               }
           }
           return (string[])list.ToArray(typeof(string));
        }

    }
}
