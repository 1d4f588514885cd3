using System;
using System.Windows.Forms;
using System.Diagnostics;

namespace ELDENIA.ADK.UI
{
    /// <summary>
    /// CReports is used to report errors/warning to a user or system.
    /// </summary>
    public class CReports
    {
        private const string RUN_TIME_ERROR_INFO = "Unexpected run-time error occurred. Please contact your local Arena technical support and provide them with the information contained in details section. We recommend you first create a backup copy of your currently opened project file and then close the application.";

        static CReports()
        {
        }

        protected static Form Parent
        {
            get
            {
                // Before the service manager exists, reports have no owner window and are shown
                // unowned.
                if (!CServiceManager.IsInitialized)
                {
                    return null;
                }

                return CServiceManager.Instance.Parent;
            }
        }

        private delegate DialogResult ShowReportHandler(IWin32Window parent, string caption, string textformat, Exception e, ReportButtons buttons, ReportIcon icon);

        protected static DialogResult ShowReport(IWin32Window parent, string caption, string textformat, Exception e, ReportButtons buttons, ReportIcon icon)
        {
            // Reentry through Invoke marshals the whole report onto the parent control's UI
            // thread, because a form must not be shown from a worker thread.
            if (parent is Control)
            {
                Control parentControl = parent as Control;

                if (parentControl.InvokeRequired)
                {
                    return (DialogResult)parentControl.Invoke(new ShowReportHandler(ShowReport), parent, caption, textformat, e, buttons, icon);
                }
            }

            // A null exception is replaced with a placeholder so that the trace and the details
            // text below never dereference null.
            if (e == null)
            {
                e = new Exception("Fatal error - null exception pointer.");
            }

            Trace.WriteLine(e);

            ReportForm rf = new ReportForm();

            rf.Caption = caption;
            rf.Buttons = buttons;
            rf.ReportIcon = icon;

            // Source is taken from the innermost exception, which is usually where the failure
            // began.
            Exception ie = GetInnerMostException(e);

            // The description is always the fixed run-time text; textformat is never used here, so
            // format strings passed by callers have no effect.
            rf.Description = RUN_TIME_ERROR_INFO;

            rf.StackTrace = CreateStackTrace(e, "") + "\n\nSource:\n  " + ie.Source;

            rf.StackTrace += "\n\n================= Exception ToString =================\n";
            rf.StackTrace += e.ToString();

            DialogResult res = DialogResult.None;

            // Owner is set only for a form whose handle exists; otherwise the dialog is shown
            // without an owner.
            if (parent != null && parent is Form && ((Form)parent).IsHandleCreated)
            {
                rf.Icon = ((Form)parent).Icon;

                res = rf.ShowDialog(parent);
            }
            else
            {
                res = rf.ShowDialog();
            }

            return res;
        }

        /// <summary>
        /// Builds the stack trace text of an exception and all its inner exceptions.
        /// </summary>
        protected static string CreateStackTrace(Exception ex, string stackTrace)
        {
            // Recursion prepends each inner exception's block before the accumulated text, so the
            // innermost exception appears first. For example, A wrapping B produces the block for
            // B followed by the block for A.
            string sInfo =
            "Message:\r\n" + ex.Message +
            "\r\nException: \r\n" + ex.GetType().FullName +
            "\r\nStack Trace:\r\n" + ex.StackTrace + "\r\n\r\n" + stackTrace;
            if (ex.InnerException != null)
            {
                sInfo = CreateStackTrace(ex.InnerException, sInfo);
            }

            return sInfo;
        }

        protected static Exception GetInnerMostException(Exception ex)
        {
            Exception tmp = ex;

            if (ex.InnerException != null)
            {
                // Follows the InnerException chain to its end; the exception passed in is returned
                // when it has no inner one.
                tmp = GetInnerMostException(ex.InnerException);
            }

            return tmp;
        }

        /// <summary>
        /// Allows to specify a strange event directly to the end user.
        /// </summary>
        public static void ReportError(Exception e)
        {
            ShowReport(Parent, GeneralProperties.Instance.ProductName, "{0}", e, ReportButtons.rbOKDetails, ReportIcon.Error);
        }

        /// <summary>
        /// Allows to specify a strange event directly to the end user.
        /// </summary>
        public static DialogResult ReportError(Exception e, ReportButtons buttons)
        {
            return ShowReport(Parent, GeneralProperties.Instance.ProductName, "{0}", e, buttons, ReportIcon.Error);
        }

        /// <summary>
        /// Allows to specify a strange event directly to the end user.
        /// </summary>
        public static void ReportError(object sender, Exception e)
        {
            // The caption names the sender's runtime type, or shows <null> when no sender is
            // given.
            ShowReport(Parent, GeneralProperties.Instance.ProductName + ": " + (sender != null ? sender.GetType().FullName : "<null>"), "{0}", e, ReportButtons.rbOKDetails, ReportIcon.Error);
        }

        /// <summary>
        /// Allows to specify a strange event directly to the end user.
        /// </summary>
        public static DialogResult ReportError(object sender, Exception e, ReportButtons buttons)
        {
            return ShowReport(Parent, GeneralProperties.Instance.ProductName + ": " + (sender != null ? sender.GetType().FullName : "<null>"), "{0}", e, buttons, ReportIcon.Error);
        }

        /// <summary>
        /// Allows to specify a strange event directly to the end user.
        /// </summary>
        public static void ReportError(Exception e, string caption)
        {
            ShowReport(Parent, caption, "{0}", e, ReportButtons.rbOKDetails, ReportIcon.Error);
        }

        /// <summary>
        /// Allows to specify a strange event directly to the end user.
        /// </summary>
        public static DialogResult ReportError(Exception e, string caption, ReportButtons buttons)
        {
            return ShowReport(Parent, caption, "{0}", e, buttons, ReportIcon.Error);
        }

        /// <summary>
        /// Allows to specify a strange event directly to the end user.
        /// </summary>
        public static void ReportError(string textformat, Exception e)
        {
            ShowReport(Parent, GeneralProperties.Instance.ProductName, textformat, e, ReportButtons.rbOKDetails, ReportIcon.Error);
        }

        /// <summary>
        /// Allows to specify a strange event directly to the end user.
        /// </summary>
        public static DialogResult ReportError(string textformat, Exception e, ReportButtons buttons)
        {
            return ShowReport(Parent, GeneralProperties.Instance.ProductName, textformat, e, buttons, ReportIcon.Error);
        }

        /// <summary>
        /// Allows to specify a strange event directly to the end user.
        /// </summary>
        public static void ReportError( object sender, string textformat, Exception e)
        {
            ShowReport(Parent, GeneralProperties.Instance.ProductName + ": " + (sender != null ? sender.GetType().FullName : "<null>"), textformat, e, ReportButtons.rbOKDetails, ReportIcon.Error);
        }

        /// <summary>
        /// Allows to specify a strange event directly to the end user.
        /// </summary>
        public static DialogResult ReportError(object sender, string textformat, Exception e, ReportButtons buttons)
        {
            return ShowReport(Parent, GeneralProperties.Instance.ProductName + ": " + (sender != null ? sender.GetType().FullName : "<null>"), textformat, e, buttons, ReportIcon.Error);
        }

        /// <summary>
        /// Allows to specify a strange event directly to the end user.
        /// </summary>
        public static void ReportError(string textformat, Exception e, string caption)
        {
            ShowReport(Parent, caption, textformat, e, ReportButtons.rbOKDetails, ReportIcon.Error);
        }

        /// <summary>
        /// Allows to specify a strange event directly to the end user.
        /// </summary>
        public static DialogResult ReportError(string textformat, Exception e, string caption, ReportButtons buttons)
        {
            return ShowReport(Parent, caption, textformat, e, buttons, ReportIcon.Error);
        }

        /// <summary>
        /// Allows to specify regular information directly to the end user.
        /// </summary>
        /// <returns>The user's response to the message box.</returns>
        public static DialogResult ReportInfo(string text, MessageBoxButtons btns)
        {
            // These info boxes always use the product name as the caption and do not marshal
            // threads, so they must be called on a UI thread.
            return System.Windows.Forms.MessageBox.Show(text, GeneralProperties.Instance.ProductName, btns, MessageBoxIcon.Information);
        }

        /// <summary>
        /// Allows to specify regular information directly to the end user with only OK buttons.
        /// </summary>
        /// <returns>The user's response to the message box.</returns>
        public static DialogResult ReportInfo(string text)
        {
            return System.Windows.Forms.MessageBox.Show(text, GeneralProperties.Instance.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>
        /// Allows to specify regular information directly to the end user.
        /// </summary>
        /// <returns>The user's response to the message box.</returns>
        public static DialogResult ReportInfo(string text, MessageBoxButtons btns, MessageBoxIcon icon)
        {
            return System.Windows.Forms.MessageBox.Show(text, GeneralProperties.Instance.ProductName, btns, icon);
        }

        /// <summary>
        /// Allows to specify regular information directly to the end user.
        /// </summary>
        /// <returns>The user's response to the message box.</returns>
        public static DialogResult ReportInfo( IWin32Window owner, string text, MessageBoxButtons btns)
        {
            return System.Windows.Forms.MessageBox.Show(owner, text, GeneralProperties.Instance.ProductName, btns, MessageBoxIcon.Information);
        }

        /// <summary>
        /// Allows to specify regular information directly to the end user with only OK buttons.
        /// </summary>
        /// <returns>The user's response to the message box.</returns>
        public static DialogResult ReportInfo( IWin32Window owner, string text)
        {
            return System.Windows.Forms.MessageBox.Show(owner, text, GeneralProperties.Instance.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        /// <summary>
        /// Allows to specify regular information directly to the end user.
        /// </summary>
        /// <returns>The user's response to the message box.</returns>
        public static DialogResult ReportInfo(IWin32Window owner, string text, MessageBoxButtons btns, MessageBoxIcon icon )
        {
            return System.Windows.Forms.MessageBox.Show(owner, text, GeneralProperties.Instance.ProductName, btns, icon);
        }

        // UniReport functions
        //

        public static DialogResult UniReport(IWin32Window parent, string caption, string text, string details, 
            ref bool dontShowAgain, ReportButtons buttons, ReportIcon icon)
        {
            ReportForm rf = new ReportForm();

            rf.Caption = caption;
            rf.Buttons = buttons;
            rf.ReportIcon =  icon;

            rf.Description = text;
            rf.StackTrace = details;

            // The checkbox is seeded from the caller's value and read back after the dialog
            // closes, so the ref flag round-trips the user's choice.
            rf.ShowDontShowAgainCheckbox(true);
            rf.DontShowAgainCheckBoxValue = dontShowAgain;

            DialogResult res = DialogResult.None;
            // Unlike ShowReport, there is no Invoke marshalling here, so callers must already be
            // on the UI thread.
            if (parent != null && parent is Form && ((Form)parent).IsHandleCreated)
            {
                rf.Icon = ((Form)parent).Icon;

                res = rf.ShowDialog(parent);
            }
            else
            {
                res = rf.ShowDialog();
            }

            dontShowAgain = rf.DontShowAgainCheckBoxValue;
            return res;
        }

        public static DialogResult UniReport(IWin32Window parent, string caption, string text, string details, 
            ReportButtons buttons, ReportIcon icon)
        {
            ReportForm rf = new ReportForm();

            rf.Caption = caption;
            rf.Buttons = buttons;
            rf.ReportIcon = icon;

            rf.Description = text;
            rf.StackTrace = details;

            DialogResult res = DialogResult.None;
            if (parent != null && parent is Form && ((Form)parent).IsHandleCreated)
            {
                rf.Icon = ((Form)parent).Icon;

                res = rf.ShowDialog(parent);
            }
            else
            {
                res = rf.ShowDialog();
            }

            return res;
        }

        public static DialogResult UniReport(string caption, string text, string details, 
            ReportButtons buttons, ReportIcon icon)
        {
            return UniReport(Parent, caption, text, details, buttons, icon);
        }

        public static DialogResult UniReport(string caption, string text, string details, ref bool dontShowAgain,
            ReportButtons buttons, ReportIcon icon)
        {
            return UniReport(Parent, caption, text, details, ref dontShowAgain, buttons, icon);
        }

        public static DialogResult UniReport(string text)
        {
            // An empty details string goes with the OK-only button set; the overloads that take
            // details switch to OK plus Details.
            return UniReport(GeneralProperties.Instance.ProductName, text, "", ReportButtons.rbOK, ReportIcon.Information);
        }

        public static DialogResult UniReport(string text, ref bool dontShowAgain)
        {
            return UniReport(GeneralProperties.Instance.ProductName, text, "", ref dontShowAgain, ReportButtons.rbOK, ReportIcon.Information);
        }

        public static DialogResult UniReport(string text, ReportIcon icon)
        {
            return UniReport(GeneralProperties.Instance.ProductName, text, "", ReportButtons.rbOK, icon);
        }

        public static DialogResult UniReport(string text, ref bool dontShowAgain, ReportIcon icon)
        {
            return UniReport(GeneralProperties.Instance.ProductName, text, "", ref dontShowAgain, ReportButtons.rbOK, icon);
        }

        public static DialogResult UniReport(string text, string details)
        {
            return UniReport(GeneralProperties.Instance.ProductName, text, details, ReportButtons.rbOKDetails, ReportIcon.Information);
        }

        public static DialogResult UniReport(string text, string details, ref bool dontShowAgain)
        {
            return UniReport(GeneralProperties.Instance.ProductName, text, details, ref dontShowAgain, ReportButtons.rbOKDetails, ReportIcon.Information);
        }

        public static DialogResult UniReport(IWin32Window parent, string text)
        {
            return UniReport(parent, GeneralProperties.Instance.ProductName, text, "", ReportButtons.rbOK, ReportIcon.Information);
        }

        public static DialogResult UniReport(IWin32Window parent, string text, ref bool dontShowAgain)
        {
            return UniReport(parent, GeneralProperties.Instance.ProductName, text, "", ref dontShowAgain, ReportButtons.rbOK, ReportIcon.Information);
        }

        public static DialogResult UniReport(IWin32Window parent, string text, ReportIcon icon)
        {
            return UniReport(parent, GeneralProperties.Instance.ProductName, text, "", ReportButtons.rbOK, icon);
        }

        public static DialogResult UniReport(IWin32Window parent, string text, ref bool dontShowAgain, ReportIcon icon)
        {
            return UniReport(parent, GeneralProperties.Instance.ProductName, text, "", ref dontShowAgain, ReportButtons.rbOK, icon);
        }

        public static DialogResult UniReport(IWin32Window parent, string text, string details)
        {
            return UniReport(parent, GeneralProperties.Instance.ProductName, text, details, ReportButtons.rbOKDetails, ReportIcon.Information);
        }

        public static DialogResult UniReport(IWin32Window parent, string text, string details, ref bool dontShowAgain)
        {
            return UniReport(parent, GeneralProperties.Instance.ProductName, text, details, ref dontShowAgain, ReportButtons.rbOKDetails, ReportIcon.Information);
        }


        public static DialogResult ReportInfoEx(string text, InfoFormButtons buttons, ReportIcon icon )
        {
            InfoForm rf;

            // Size is chosen by text length: 80 characters or fewer, or null, gives the default
            // form; 81 to 249 gives Medium; 250 or more gives Large. For example, 100 characters
            // yields Medium.
            if (text != null &&
                text.Length > 80)
            {
                int textLen = text.Length;
                if (textLen < 250)
                {
                    rf = new InfoForm(InfoFormSize.Medium);
                }
                else
                {
                    rf = new InfoForm(InfoFormSize.Large);
                }
            }
            else
            {
                rf = new InfoForm();
            }

            rf.Caption = GeneralProperties.Instance.ProductName;
            rf.ReportIcon = icon;
            rf.Buttons = buttons;

            rf.Description = text;
            // Parent may be null before initialization, and in that case the dialog is shown
            // unowned.
            return rf.ShowDialog(Parent);
        }


    }
}
