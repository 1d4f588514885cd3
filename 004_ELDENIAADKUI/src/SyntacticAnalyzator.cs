using System;
/*The syntactic analyzer checks that the structures of the expression are correct, not whether the variables/functions have the correct types
(i.e. that variable of type true/false is type and is first in the expression).
The syntactic analyzer uses linear "parsing", that is it first analyzes the first structure in the expression and then what next and so on until it is
reaches the end or error.*/
namespace ELDENIA.ADK.UI
{
	/// <summary>
	/// Syntactic analyzator. Is used for analyzing conditions
	/// written in toolbar and menu xmls for items.
	/// </summary>
	internal class SyntacticAnalyzator
    {
        /// <summary>
        /// The lexer is shared with the caller, and every rule below moves its cursor, so the order
        /// of nextToken and previousToken calls is what keeps the parse in step.
        /// </summary>
        private LexicalAnalyzer le;
        private ExpressionChecker _evaluator;
        /// <summary>
        /// Both collaborators are used as given. Token positions live in the lexer and value
        /// lookups go through the checker.
        /// </summary>
        public SyntacticAnalyzator(LexicalAnalyzer oLexicalAnalyzer,ExpressionChecker evaluator)
        {
            le = oLexicalAnalyzer;
            _evaluator = evaluator;
        }
        /// <summary>
        /// This is the entry point for a whole condition. If any token is left after the top-level
        /// expression has been parsed, it is a syntax error rather than something to ignore.
        /// </summary>
        public bool Symbol(bool evaluate)
        {
            bool result = Expression(evaluate);
            if (le.isNextToken())
            {
                throw new Exception("Error in Symbol");
            }
            return result;
        }
        public bool Expression(bool evaluate)
        {
            /*
            We are evaluating whole expression only if the primary term is FALSE, because if it would be TRUE - we only have to evaluate the first term
            else the whole expression would have to be evaluated in any case
            */
            bool v = Term(evaluate);
            // The OR tail is parsed even when the left term is already true, because its tokens
            // still have to be consumed. Passing evaluate=false only stops the lookups from being
            // performed for real.
            return ExpressionC(v, evaluate);
        }
        /// <summary>
        /// <term>OR expression' | Empty string
        /// This is based on left term recursion elimination
        /// </summary>
        public bool ExpressionC(bool v, bool evaluate)
        {
            // This reads one token ahead. If that token is not OR, previousToken hands it back so
            // the caller can see it, for example a closing bracket.
            le.nextToken();
            if (le.lastToken == LexicalAnalyzer.Token.t_or)
            {
                bool res;
                //if primary is false or evaluation is true, we have to evaluate the other term too
                if (evaluate == true && v == false)
                {
                    // The right side is evaluated for real only when the caller is evaluating and
                    // the left side is false. Otherwise it is just parsed.
                    res = Expression(true);
                }
                else
                {
                    res = Expression(false);
                    // The result of a skipped parse is meaningless, so it is discarded. A true v
                    // returns true regardless, and a false v only gets here when evaluate is off.
                    res = false;
                }
                if (v == false)
                    return res; 
                else
                    return true;
            }
            else
            {
                // This is the empty alternative. The lookahead token is put back, so "A" on its
                // own yields v unchanged.
                le.previousToken();
                return v;
            }
        }
        public bool Term(bool evaluate)
        {
            /*
             * The evaluation of the whole term is done only if the first form is evaluating to TRUE, because if the FORM evaluates to FALSE, there is no need to evaluate the second part
             * No need to evaluate -> greater efficiency
             */
            bool v = Form(evaluate);
            // AND binds tighter than OR because Expression is built from Terms and Term is built
            // from Forms.
            return TermC(v, evaluate);
        }
        /// <summary>
        /// term -> form' AND term | Empty string
        /// This is based on left term recursion elimination
        /// </summary>
        public bool TermC(bool v, bool evaluate)
        {
            le.nextToken();
            if (le.lastToken == LexicalAnalyzer.Token.t_and)
            {
                bool res;
                //evaluating only if the first value is true. No need to evaluate if it's false, then we know whole expression is false
                if (evaluate == true && v != false)
                {
                    // The right side is evaluated only while the left side is true. For example,
                    // in "false AND X" the X is parsed but not looked up.
                    res = Term(true);
                }
                else
                {
                    res = Term(false);
                    // After a skipped parse the value is ignored. A false v makes the whole term
                    // false through the check below.
                    res = true; //we know only the first form is false => whole expression is false => in case of AND we doesn't have to take care of result
                }
                if (v == true)
                    return res;
                else
                    return false;
            }
            else
            {
                // This is the empty alternative. The lookahead goes back to the stream for the
                // enclosing rule.
                le.previousToken();
                return v;
            }
        }
        public bool Form(bool evaluate)
        {
            // Form always consumes its first token itself. Every branch below is chosen by that
            // token.
            le.nextToken();
            if (le.lastToken == LexicalAnalyzer.Token.t_true)
            {
                return true;
            }
            else if (le.lastToken == LexicalAnalyzer.Token.t_false)
            {
                return false;
            }
            else if (le.lastToken == LexicalAnalyzer.Token.t_not)
            {
                // NOT applies to the next Form only. "NOT a AND b" negates just a. The evaluate
                // flag passes through unchanged.
                return !Form(evaluate);
            }
            else if (le.lastToken == LexicalAnalyzer.Token.t_openb)
            {
                // A parenthesised expression must be closed straight after the inner Expression.
                // Otherwise the parse fails.
                bool result = Expression(evaluate);
                le.nextToken();
                if (le.lastToken != LexicalAnalyzer.Token.t_closeb)
                {
                    throw new Exception("Term");
                }
                return result;
            }
            else if (le.lastToken == LexicalAnalyzer.Token.t_state)
            {
                // Each named operand is resolved by the checker. When evaluate is false the
                // checker receives that flag, so skipped branches can avoid real lookups.
                return _evaluator.EvaluateStateValueBool(le.StateName, evaluate);
            }
            else if (le.lastToken == LexicalAnalyzer.Token.t_service)
            {
                return _evaluator.EvaluateServiceValueBool(le.StateName, evaluate);
            }
            else if (le.lastToken == LexicalAnalyzer.Token.t_command)
            {
                return _evaluator.EvaluateCommandValueBool(le.StateName, evaluate);
            }
            else if (le.lastToken == LexicalAnalyzer.Token.t_management)
            {
                return _evaluator.EvaluateManagementValueBool(le.StateName, evaluate);
            }
            else if (le.lastToken == LexicalAnalyzer.Token.t_toolwindow)
            {
                return _evaluator.EvaluateToolWindowValueBool(le.StateName, evaluate);
            }
            //comparisons between strings
            else if (le.lastToken == LexicalAnalyzer.Token.t_equalStr)
            {
                // EqualStr must be followed directly by an opening bracket.
                le.nextToken();
                if (le.lastToken == LexicalAnalyzer.Token.t_openb)
                {
                    // The result starts as true and is ANDed with each comparison. If nothing
                    // follows the first operand, EqualStr is true.
                    bool result = true;
                    le.nextToken();
                    //saving the source string
                    string str1 = "";
                    // The first operand is the reference value. It can be any named source or a
                    // literal string.
                    if (le.lastToken == LexicalAnalyzer.Token.t_state)
                    {
                        str1 = _evaluator.EvaluateStateValueString(le.StateName, evaluate);
                    }
                    else if (le.lastToken == LexicalAnalyzer.Token.t_service)
                    {
                        str1 = _evaluator.EvaluateServiceValueString(le.StateName, evaluate);
                    }
                    else if (le.lastToken == LexicalAnalyzer.Token.t_command)
                    {
                        str1 = _evaluator.EvaluateCommandValueString(le.StateName, evaluate);
                    }
                    else if (le.lastToken == LexicalAnalyzer.Token.t_toolwindow)
                    {
                        str1 = _evaluator.EvaluateToolWindowValueString(le.StateName, evaluate);
                    }
                    else if (le.lastToken == LexicalAnalyzer.Token.t_management)
                    {
                        str1 = _evaluator.EvaluateManagementValueString(le.StateName, evaluate);
                    }
                    //we are allowing fixed strings too
                    else if (le.lastToken == LexicalAnalyzer.Token.t_string)
                    {
                        str1 = le.StateName;
                    }
                    else
                        throw new Exception("EqualStr function failed in expression: " + le.Expression + " on char. number: " + Convert.ToString(le.Position));
                    //getting next token
                    //we really have to compare with something
                    le.nextToken();
                    // The arguments are read one token after another until the closing bracket. No
                    // commas are consumed, so the arguments are separated only by the lexer's
                    // tokenisation.
                    string currStr = "";
                    while (le.lastToken != LexicalAnalyzer.Token.t_closeb)
                    {
                        if (le.lastToken == LexicalAnalyzer.Token.t_state)
                        {
                            currStr = _evaluator.EvaluateStateValueString(le.StateName, evaluate);
                        }
                        else if (le.lastToken == LexicalAnalyzer.Token.t_service)
                        {
                            currStr = _evaluator.EvaluateServiceValueString(le.StateName, evaluate);
                        }
                        else if (le.lastToken == LexicalAnalyzer.Token.t_command)
                        {
                            currStr = _evaluator.EvaluateCommandValueString(le.StateName, evaluate);
                        }
                        else if (le.lastToken == LexicalAnalyzer.Token.t_toolwindow)
                        {
                            currStr = _evaluator.EvaluateToolWindowValueString(le.StateName, evaluate);
                        }
                        else if (le.lastToken == LexicalAnalyzer.Token.t_management)
                        {
                            currStr = _evaluator.EvaluateManagementValueString(le.StateName, evaluate);
                        }
                        else if (le.lastToken == LexicalAnalyzer.Token.t_string)
                        {
                            currStr = le.StateName;
                        }
                        else
                            throw new Exception("EqualStr function failed in expression: " + le.Expression + " on char. number: " + Convert.ToString(le.Position));
                        //comparing only if neither value is missing
                        if (currStr != null && str1 != null)
                        {
                            // The comparison is ordinal and case-sensitive. Every argument has to
                            // equal the first, so EqualStr(a, a, b) is false.
                            result &= str1.Equals(currStr);
                        }
                        else
                        {
                            // A null value on either side forces false for the rest of the call,
                            // even if other arguments match.
                            result = false;
                        }
                        le.nextToken();
                    }
                    // A parse-only pass returns true so that it does not disturb the enclosing AND
                    // logic.
                    if (evaluate == false)
                        return true;
                    else
                        return result;
                }
                else
                {
                    throw new Exception("Evaluation of expression: " + le.Expression + " failed on EqualStr function. Opening bracket not found.");
                }
            }
            else if (le.lastToken == LexicalAnalyzer.Token.t_inStr)
            {
                le.nextToken();
                if (le.lastToken == LexicalAnalyzer.Token.t_openb)
                {
                    // The result starts as false and is ORed with each comparison. InStr is true
                    // when any later argument equals the first.
                    bool result = false;
                    le.nextToken();
                    string compared = "";
                    if (le.lastToken == LexicalAnalyzer.Token.t_state)
                    {
                        compared = _evaluator.EvaluateStateValueString(le.StateName, evaluate);
                    }
                    else if (le.lastToken == LexicalAnalyzer.Token.t_service)
                    {
                        compared = _evaluator.EvaluateServiceValueString(le.StateName, evaluate);
                    }
                    else if (le.lastToken == LexicalAnalyzer.Token.t_command)
                    {
                        compared = _evaluator.EvaluateCommandValueString(le.StateName, evaluate);
                    }
                    else if (le.lastToken == LexicalAnalyzer.Token.t_toolwindow)
                    {
                        compared = _evaluator.EvaluateToolWindowValueString(le.StateName, evaluate);
                    }
                    else if (le.lastToken == LexicalAnalyzer.Token.t_management)
                    {
                        compared = _evaluator.EvaluateManagementValueString(le.StateName, evaluate);
                    }
                    else if (le.lastToken == LexicalAnalyzer.Token.t_string)
                    {
                        compared = le.StateName;
                    }
                    else
                        throw new Exception("InStr function failed in expression: " + le.Expression + " on char. number: " + Convert.ToString(le.Position));
                    //missing value in comparison
                    if (compared == null)
                    {
                        // With evaluation on, a missing first value makes InStr false.
                        // The remaining arguments and the closing bracket are still consumed below.
                        if (evaluate == true)
                            result = false;
                    }
                    // A null first value falls through, so the argument list is still consumed.
                    le.nextToken();
                    string curr = "";
                    while (le.lastToken != LexicalAnalyzer.Token.t_closeb)
                    {
                        if (le.lastToken == LexicalAnalyzer.Token.t_state)
                        {
                            curr = _evaluator.EvaluateStateValueString(le.StateName, evaluate);
                        }
                        else if (le.lastToken == LexicalAnalyzer.Token.t_service)
                        {
                            curr = _evaluator.EvaluateServiceValueString(le.StateName, evaluate);
                        }
                        else if (le.lastToken == LexicalAnalyzer.Token.t_command)
                        {
                            curr = _evaluator.EvaluateCommandValueString(le.StateName, evaluate);
                        }
                        else if (le.lastToken == LexicalAnalyzer.Token.t_toolwindow)
                        {
                            curr = _evaluator.EvaluateToolWindowValueString(le.StateName, evaluate);
                        }
                        else if (le.lastToken == LexicalAnalyzer.Token.t_management)
                        {
                            curr = _evaluator.EvaluateManagementValueString(le.StateName, evaluate);
                        }
                        else if (le.lastToken == LexicalAnalyzer.Token.t_string)
                        {
                            curr = le.StateName;
                        }
                        else
                            throw new Exception("InStr function failed in expression: " + le.Expression + " on char. number: " + Convert.ToString(le.Position));
                       //if not missing
                        if (curr != null && compared != null)
                        {
                            // Null arguments are skipped and do not count as a match. InStr(a,
                            // null, a) is true.
                            result |= compared.Equals(curr);
                        }
                        le.nextToken();
                    }
                    if (evaluate == false)
                        return true;
                    else
                        return result;
                }
                else
                {
                    throw new Exception("Evaluation of expression: " + le.Expression + " failed on InStr function. Opening bracket not found.");
                }
            }
            else
            {
                // Any other token cannot start a Form, and the position is reported to help locate
                // the bad token.
                throw new Exception("Evaluation of expression " + le.Expression + " failed at position " + le.Position);
            }
        }
	}
}
