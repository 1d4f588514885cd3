using System;
using System.Collections.Specialized;
using ELDENIA.ADK.UI.Registration;

namespace ELDENIA.ADK.UI.Registration.Elements
{
    /// <summary>
    /// Wrapper for the menu node.
    /// </summary>
	public class MainMenuElement : PackageElement
	{

        /// <summary>
        /// Constructor.
        /// </summary>
        /// <param name="oRegistry">The registry to work with.</param>
        /// <param name="sPackageID">Package ID.</param>
        public MainMenuElement(Registry oRegistry, string sPackageID) : base(oRegistry, sPackageID) {
			m_NodeName = NODE_NAME;
            RestoreNode();
        }
        /// <summary>
        /// Do all required main menu item expression checking.
        /// </summary>
        /// <param name="visibilityExpression">Visibility state expression.</param>
        /// <param name="enableExpression">Enable state expression.</param>
        /// <param name="checkExpression">Check state expression.</param>
        /// <param name="toolTipExpression">Tool tip text expression.</param>
        /// <param name="validationErrors">Expression errors.</param>
        /// <returns>True if no syntax errors were found in expression, False otherwise.</returns>
        public static bool VerifyMenuItemExpressions(string visibilityExpression, string enableExpression, string checkExpression, string toolTipExpression,
            out string[] validationErrors) {            
            StringCollection errorList = new StringCollection();                        
            string error = null;
            bool result = true;
            // Null or empty expressions count as valid and are not checked.
            if (visibilityExpression != null && visibilityExpression != "" && !ExpressionChecker.CheckSyntax(visibilityExpression, out error)) {
                result = false;
                errorList.Add("\tInvalid value in 'visibleState' attribute: " + error);
            }
            if (enableExpression != null && enableExpression != "" && !ExpressionChecker.CheckSyntax(enableExpression, out error)) {
                result = false;
                errorList.Add("\tInvalid value in 'enableState' attribute: " + error);
            }
            if (checkExpression != null && checkExpression != "" && !ExpressionChecker.CheckSyntax(checkExpression, out error)) {
                result = false;
                errorList.Add("\tInvalid value in 'checkState' attribute: " + error);
            }
            // Tooltip expressions are checked by the text expression checker, not the boolean one.
            if (toolTipExpression != null && toolTipExpression != "" && !TextExpressionChecker.CheckSyntax(toolTipExpression, out error)) {
                result = false;
                errorList.Add("\tInvalid value in 'toolTipExpression' attribute: " + error);
            }
            // On success validationErrors is null, not an empty array.
            if (!result && errorList.Count > 0) {
                validationErrors = new string[errorList.Count];
                errorList.CopyTo(validationErrors, 0);
            } else
                validationErrors = null;            
            return result;            
        }

        #region Constants
        private const string NODE_NAME = "mainMenu";
		#endregion
	}
}
