using System;
using System.Windows.Forms;
using System.Diagnostics;
using System.Collections;

namespace ELDENIA.ADK.UI
{
    /// <summary>
    /// Provides interface to check correctness of logical or mathematical expression and to get a value.
    /// </summary>
    public class ExpressionChecker
    {
        public const string C_KEYWORD_STATE = "STATE";
        public const string C_KEYWORD_SERVICE = "SERVICE";
        public const string C_KEYWORD_TOOLWINDOW = "TOOLWINDOW";
        public const string C_KEYWORD_MANAGEMENT = "MANAGEMENT";
        public const string C_KEYWORD_RESOURCE = "RESOURCE";
        public const string C_KEYWORD_COMMAND = "COMMAND";

        /// <summary>
        /// Calls to this method are compiled away unless the LOGEXPRESSIONS symbol is defined.
        /// </summary>
        [Conditional("LOGEXPRESSIONS")]
        public static void LogExpressionMessage(string message)
        {
        }
        /// <summary>
        /// Creates an instance of ExpressionChecker.
        /// </summary>
        public ExpressionChecker()
        {
        }


        /// <summary>
        /// Returns the state names referenced by a condition. A "STATE." prefix is removed, and
        /// otherwise only the text before the first dot is kept. For example, "STATE.Foo.Bar" gives
        /// "Foo" and "Foo.Visible" gives "Foo".
        /// </summary>
        public static string[] StatesList(string expression)
        {
            ArrayList list = new ArrayList();

            LexicalAnalyzer lexAnal = new LexicalAnalyzer(expression);
            while (lexAnal.lastToken != LexicalAnalyzer.Token.t_EOF)
            {
                lexAnal.nextToken();
                if (lexAnal.lastToken == LexicalAnalyzer.Token.t_state)
                {
                    if (!list.Contains(lexAnal.StateName))
                    {
                        string[] parts = lexAnal.StateName.Split('.');
                        if (parts != null && parts.Length > 0)
                        {
                            if (parts[0].ToUpper().Equals(C_KEYWORD_STATE) && parts.Length >= 2)
                                list.Add(parts[1]);
                            else
                                list.Add(parts[0]);
                        }
                    }

                }
            }
            return (string[])list.ToArray(typeof(string));
        }

        /// <summary>
        /// Checks if syntax of the expression is correct.
        /// </summary>
        /// <param name="expression">Expression to be checked</param>
        /// <returns>True if expression syntax is OK, throws exception otherwise.</returns>
        public static bool CheckSyntax(string expression)
        {
            // defaultValue true, evaluate false, handleExceptions false. Only the syntax is
            // checked, and errors are thrown.
            new ExpressionChecker().EvaluateExpression(expression, true, false, false);
            return true;
        }


        /// <summary>
        /// Checks if syntax of the expression is correct.
        /// </summary>
        /// <param name="expression">Expression to be checked</param>
        /// <param name="errorDescription">Return description of found error</param>
        /// <returns>True if expression syntax is OK, False otherwise.</returns>
        public static bool CheckSyntax(string expression, out string errorDescription)
        {
            try
            {
                new ExpressionChecker().EvaluateExpression(expression, true, false, false);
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
        /// Evaluates boolean value of the textual expression.
        /// Syntax rules:
        /// Logical operators are case insensitive: &, |, ! or AND, OR, NOT
        /// There can be a priority of a block of the expression by using braces: ( )
        /// Text value of a state is preceeded by '"' character and it is case sensitive, for example: 
        /// StateName="ThisWord" - is true only if the current text reperesentation of StateName is 'ThisWord'.
        /// Numerical value of a state is simple numerical:
        /// StateName|50 - is true if there is a text reperesentation of StateName greater than 50
        /// StateName| -50 - is true if there is a text reperesentation of StateName smaller than 50
        /// </summary>
        /// <param name="expression"></param>
        /// <param name="defaultValue"></param>
        /// <param name="evaluate">false if syntax checking only should be performed</param>
        /// <returns></returns>
        public bool EvaluateExpression(string expression, bool defaultValue, bool evaluate)
        {
            return this.EvaluateExpression(expression, defaultValue, evaluate, true);
        }

        /// <summary>
        /// Evaluates boolean value of the textual expression.
        /// Syntax rules:
        /// Logical operators are case insensitive: &, |, ! or AND, OR, NOT
        /// There can be a priority of a block of the expression by using braces: ( )
        /// Text value of a state is preceeded by '"' character and it is case sensitive, for example: 
        /// StateName="ThisWord" - is true only if the current text reperesentation of StateName is 'ThisWord'.
        /// Numerical value of a state is simple numerical:
        /// StateName|50 - is true if there is a text reperesentation of StateName greater than 50
        /// StateName| -50 - is true if there is a text reperesentation of StateName smaller than 50
        /// </summary>
        /// <param name="expression"></param>
        /// <param name="defaultValue"></param>
        /// <param name="evaluate">false if syntax checking only should be performed</param>
        /// <param name="handleExceptions">false if exceptions should be thrown up</param>
        /// <returns></returns>
        public bool EvaluateExpression(string expression, bool defaultValue, bool evaluate, bool handleExceptions)
        {
            if (string.IsNullOrEmpty(expression))
                return defaultValue;

            // The literals TRUE and FALSE, in any case, are answered without lexing the
            // expression.
            if (expression.ToUpper() == "TRUE")
                return true;

            if (expression.ToUpper() == "FALSE")
                return false;

            try
            {

                LexicalAnalyzer lex = new LexicalAnalyzer(expression, this);

                SyntacticAnalyzator syn = new SyntacticAnalyzator(lex, this);

                return syn.Symbol(evaluate);
            }
            catch (System.NullReferenceException)
            {
                return defaultValue;
            }
            catch (Exception ex)
            {
                if (handleExceptions)
                {
                    CReports.ReportError(string.Format("Error in expression '{0}'. {1}", expression, ex.Message), ex);
                    return defaultValue;
                }
                else
                    throw new Exception(string.Format("Error in expression '{0}'. {1}", expression, ex.Message), ex);
            }
        }

        /// <summary>
        /// Evaluates boolean value of a state representation.
        /// </summary>
        /// <param name="StateName"></param>
        /// <param name="evaluate">false if syntax checking only should be performed</param>
        /// <returns></returns>
        public bool EvaluateStateValueBool(string StateName, bool evaluate)
        {
            object res = this.EvaluateStateValue(StateName, evaluate);

            // With evaluate false the value is ignored and true is returned, so a syntax check
            // never fails on the type of a value.
            if (evaluate)
            {
                if (res is bool)
                    return System.Convert.ToBoolean(res);
                else
                    throw new Exception("Return value of expression " + StateName + " cannot be casted to Boolean");
            }
            else
                return true;

        }

        /// <summary>
        /// Evaluate string value of a state representation.
        /// </summary>
        /// <param name="StateName"></param>
        /// <param name="evaluate">false if syntax checking only should be performed</param>
        /// <returns></returns>
        public string EvaluateStateValueString(string StateName, bool evaluate)
        {
            object res = this.EvaluateStateValue(StateName, evaluate);
            if (evaluate)
            {
                // The base EvaluateStateValue returns a bool, so with evaluate true this throws
                // unless a subclass returns a string.
                if (res is string)
                    return System.Convert.ToString(res);
                else
                    throw new Exception("Return value of expression " + StateName + " cannot be casted to String");
            }
            else
                return "true";
        }

        /// <summary>
        /// Evaluates state name and gets its value.
        /// </summary>
        /// <param name="StateName">State identifier - name and optionally state object name (ie. "MyState.Visible")</param>
        /// <param name="evaluate">false if syntax checking only should be performed</param>
        /// <returns></returns>
        protected virtual object EvaluateStateValue(string StateName, bool evaluate)
        {
            // This base version only checks the form and always returns true. Subclasses supply
            // the real value.
            string[] stateProp = StateName.Split('.');

            if (stateProp.Length > 0)
            {
                return true;
            }
            else
                throw new Exception(string.Format("Error in state definition - '{0}'", StateName));
        }


        /// <summary>
        /// Evaluate boolean value of a service description.
        /// </summary>
        /// <param name="serviceName"></param>
        /// <param name="evaluate">false if syntax checking only should be performed</param>
        /// <returns></returns>
        public bool EvaluateServiceValueBool(string serviceName, bool evaluate)
        {
            object res = this.EvaluateServiceValue(serviceName, evaluate);

            if (evaluate)
            {
                if (res is bool)
                    return System.Convert.ToBoolean(res);
                else
                    throw new Exception("Return value of expression " + serviceName + " cannot be casted to Boolean");
            }
            else
                return true;

        }

        /// <summary>
        /// Evaluate string value of a service description.
        /// </summary>
        /// <param name="serviceName"></param>
        /// <param name="evaluate">false if syntax checking only should be performed</param>
        /// <returns></returns>
        public string EvaluateServiceValueString(string serviceName, bool evaluate)
        {
            object res = this.EvaluateServiceValue(serviceName, evaluate);
            if (evaluate)
            {
                if (res is string)
                    return System.Convert.ToString(res);
                else
                    throw new Exception("Return value of expression " + serviceName + " cannot be casted to String");
            }
            else
                return "true";
        }

        /// <summary>
        /// Evaluates service description and gets its value.
        /// </summary>
        /// <param name="serviceName">ServiceName.Value</param>
        /// <param name="evaluate">false if syntax checking only should be performed</param>
        /// <returns></returns>
        protected virtual object EvaluateServiceValue(string serviceName, bool evaluate)
        {
            string[] servProp = serviceName.Split('.');

            // Service, command, tool-window and management names need at least one dot, as in
            // "Name.Value".
            if (servProp.Length >= 2)
            {
                return true;
            }
            else
                throw new Exception(string.Format("Error in service property definition - '{0}'", serviceName));
        }

        /// <summary>
        /// Evaluate boolean value of a Command description.
        /// </summary>
        /// <param name="commandName"></param>
        /// <param name="evaluate">false if syntax checking only should be performed</param>
        /// <returns></returns>
        public bool EvaluateCommandValueBool(string commandName, bool evaluate)
        {
            object res = this.EvaluateCommandValue(commandName, evaluate);

            if (evaluate)
            {
                if (res is bool)
                    return System.Convert.ToBoolean(res);
                else
                    throw new Exception("Return value of expression " + commandName + " cannot be casted to Boolean");
            }
            else
                return true;
        }
        public string EvaluateCommandValueString(string commandName, bool evaluate)
        {
            object res = this.EvaluateCommandValue(commandName, evaluate);
            if (evaluate)
            {
                if (res is string)
                    return System.Convert.ToString(res);
                else
                    throw new Exception("Return value of expression " + commandName + " cannot be casted to String");
            }
            else
                return "true";
        }

        /// <summary>
        /// Evaluates Command description and gets its value.
        /// </summary>
        /// <param name="commandName">CommandName.Value</param>
        /// <param name="evaluate">false if syntax checking only should be performed</param>
        /// <returns></returns>
        protected virtual object EvaluateCommandValue(string commandName, bool evaluate)
        {
            string[] servProp = commandName.Split('.');

            if (servProp.Length >= 2)
            {
                return true;
            }
            else
                throw new Exception(string.Format("Error in Command property definition - '{0}'", commandName));
        }

        /// <summary>
        /// Evaluate boolean value of a window description.
        /// </summary>
        /// <param name="toolWinName"></param>
        /// <param name="evaluate">false if syntax checking only should be performed</param>
        /// <returns></returns>
        public bool EvaluateToolWindowValueBool(string toolWinName, bool evaluate)
        {
            object res = this.EvaluateToolWindowValue(toolWinName, evaluate);

            if (evaluate)
            {
                if (res is bool)
                    return System.Convert.ToBoolean(res);
                else
                    throw new Exception("Return value of expression " + toolWinName + " cannot be casted to Boolean");
            }
            else
                return true;

        }

        /// <summary>
        /// Evaluate string value of a window description.
        /// </summary>
        /// <param name="toolWinName"></param>
        /// <param name="evaluate">false if syntax checking only should be performed</param>
        /// <returns></returns>
        public string EvaluateToolWindowValueString(string toolWinName, bool evaluate)
        {
            object res = this.EvaluateToolWindowValue(toolWinName, evaluate);
            if (evaluate)
            {
                if (res is string)
                    return System.Convert.ToString(res);
                else
                    throw new Exception("Return value of expression " + toolWinName + " cannot be casted to String");
            }
            else
                return "true";
        }

        /// <summary>
        /// Evaluates window description and gets its value.
        /// </summary>
        /// <param name="toolWinName">WinName.Value</param>
        /// <param name="evaluate">false if syntax checking only should be performed</param>
        /// <returns></returns>
        protected virtual object EvaluateToolWindowValue(string toolWinName, bool evaluate)
        {
            string[] prop = toolWinName.Split('.');

            if (prop.Length >= 2)
            {
                return true;
            }
            else
                throw new Exception(string.Format("Error in ToolWindow property definition - '{0}'", toolWinName));
        }

        /// <summary>
        /// Evaluate boolean value of a management description.
        /// </summary>
        /// <param name="managementName"></param>
        /// <param name="evaluate">false if syntax checking only should be performed</param>
        /// <returns></returns>
        public bool EvaluateManagementValueBool(string managementName, bool evaluate)
        {
            object res = this.EvaluateManagementValue(managementName, evaluate);

            if (evaluate)
            {
                if (res is bool)
                    return System.Convert.ToBoolean(res);
                else
                    throw new Exception("Return value of expression " + managementName + " cannot be casted to Boolean");
            }
            else
                return true;

        }

        /// <summary>
        /// Evaluate string value of a management description.
        /// </summary>
        /// <param name="managementName"></param>
        /// <param name="evaluate">false if syntax checking only should be performed</param>
        /// <returns></returns>
        public string EvaluateManagementValueString(string managementName, bool evaluate)
        {
            object res = this.EvaluateManagementValue(managementName, evaluate);
            if (evaluate)
            {
                if (res is string)
                    return System.Convert.ToString(res);
                else
                    throw new Exception("Return value of expression " + managementName + " cannot be casted to String");
            }
            else
                return "true";
        }

        /// <summary>
        /// Evaluates management description and gets its value.
        /// </summary>
        /// <param name="managementName">ManagementName.Value</param>
        /// <param name="evaluate">false if syntax checking only should be performed</param>
        /// <returns></returns>
        protected virtual object EvaluateManagementValue(string managementName, bool evaluate)
        {
            string[] prop = managementName.Split('.');

            if (prop.Length >= 2)
            {
                return true;
            }
            else
                throw new Exception(string.Format("Error in management property definition - '{0}'", managementName));
        }

        /// <summary>
        /// Evaluate string value of a resource key description.
        /// </summary>
        /// <param name="StateName"></param>
        /// <param name="evaluate">false if syntax checking only should be performed</param>
        /// <returns></returns>
        public string EvaluateResourceValueString(string StateName, bool evaluate)
        {
            object res = this.EvaluateResourceValue(StateName, evaluate);
            if (evaluate)
            {
                if (res is string)
                    return System.Convert.ToString(res);
                else
                    throw new Exception("Return value of expression " + StateName + " cannot be casted to String");
            }
            else
                return "true";
        }

        /// <summary>
        /// Evaluates resource key description and gets its value.
        /// </summary>
        /// <param name="resourceName">ResourceKey.ResourceImage</param>
        /// <param name="evaluate">false if syntax checking only should be performed</param>
        /// <returns></returns>
        protected virtual object EvaluateResourceValue(string resourceName, bool evaluate)
        {
            // The split is quote-aware, so dots inside quoted text do not count. Exactly two parts
            // are accepted: "Key.Image" passes, "Key" and "A.B.C" throw.
            string[] servProp = TextExpressionChecker.Split(resourceName, '.');

            if (servProp.Length == 2)
            {
                return true;
            }
            else
                throw new Exception(string.Format("Error in resource key property definition - '{0}'", resourceName));
        }
    }
}
